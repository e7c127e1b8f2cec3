Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Holds the license state for one user and runs the startup check. SEC.ini lives in a folder under
''' the user's application-data directory (SecDir) and is mirrored to IniDir. CheckSecurity calls
''' CheckSecurityDate, which fills the status and message fields below. It then shows the license
''' dialog when needed, asks for the password and compares versions. License IDs pack two dates as
''' base-36 products of a yyyyMMdd value and a random key; GetSecurityID builds them and
''' GetSecurityDate/GetSecurityDates read them back.
''' </summary>
Public Class Security

    ''' <summary>
    ''' Same file name is used in both SecDir and IniDir; CheckSecurityDate copies the SecDir one
    ''' over the IniDir one.
    ''' </summary>
    Public iniName As String = "SEC.ini"
    ''' <summary>
    ''' All license reads and writes go through this object; ShowSecurityDialog replaces it with the
    ''' instance reached through the dialog once the dialog closes.
    ''' </summary>
    Public iniFile_Sec As IniFile8.IniFile
    Public iniFile_Loc As IniFile8.IniFile
    Public SecDir As String
    Public IniDir As String
    Public LastCheckTime As Date
    Public LastAlartTime As Date

    ''' <summary>
    ''' Non-Nothing only while ShowSecurityDialog has the dialog open, so a second call activates
    ''' that window instead of opening another.
    ''' </summary>
    Public frmSecDialog As frmSecurityLicenseInfo

    ''' <summary>
    ''' Derived from the executable's product name; it is empty when the name lacks the five-segment
    ''' form, and EncryptString/DecryptString then return their input unchanged.
    ''' </summary>
    Public EncryptWord As String = GetProjectKey(Application.ExecutablePath)
    Public AppTitle As String = My.Application.Info.Title
    Public AppIcon As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
    Public EntryAssemblyName As String = General.GetEntryAssemblyName()

    ''' <summary>
    ''' "OK" or "NG", set by CheckSecurityDate; the other fields down to MSGID are display text that
    ''' ShowSecurityDialog copies into the dialog.
    ''' </summary>
    Public CheckStatus As String
    Public LicenseStatus As String
    Public Issuance As String
    Public ExpirationDateDay As String
    Public LicenseMsg1 As String
    Public LicenseMsg2 As String
    ''' <summary>
    ''' Short code naming the check that failed: L01, L01_d, L02, L03, U01, U02, U03 or S01, and
    ''' empty on success.
    ''' </summary>
    Public MSGID As String

    ''' <summary>
    ''' Eight 16-bit fields in the order of the Win32 SYSTEMTIME structure; the order matters
    ''' because SetLocalTime receives the structure by reference.
    ''' </summary>
    Public Structure SystemTime
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMiliseconds As Short
    End Structure

    ''' <summary>
    ''' Result of GetSecurityInfo: the yyyyMMdd value, its random key, their product and that
    ''' product as base-36 digits and text.
    ''' </summary>
    Public Structure SecurityInfo
        Dim SourceValue As Integer
        Dim KeyValue As Integer
        Dim KeyChar As String
        Dim Code As String
        Dim CodeValue As Integer
        Dim Bytes() As Byte
    End Structure

    ''' <summary>
    ''' The DllImport attribute binds this empty declaration to the kernel32 SetLocalTime export.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Public Shared Function SetLocalTime(ByRef sysTime As SystemTime) As Boolean

    End Function

    ''' <summary>
    ''' Picks SecDir before anything else runs, and both ini objects depend on it. With an assembly
    ''' GUID the folder is named after the GUID, otherwise after the project key.
    ''' </summary>
    Public Sub New(ByVal IniDirectory As String)
        Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Dim appName As String = My.Application.Info.Title

        Dim guid As String = GetApplicationGUID()

        Dim Localname As String = appData & "\priveTo\" & GetProjectKey(Application.ExecutablePath) ' 現在のフォルダの状態
        Dim GUIDname As String = appData & "\priveTo\" & guid ' GUIDをもとにフォルダ名を作成する

        ' When the GUID folder does not exist yet, the project-key folder is renamed to it so its
        ' SEC.ini carries over. When both exist, the project-key folder is deleted with all its
        ' contents.
        If guid <> "" Then
            If Not Directory.Exists(GUIDname) Then
                If Directory.Exists(Localname) Then
                    Directory.Move(Localname, GUIDname)
                End If
            Else
                If Directory.Exists(Localname) Then
                    Directory.Delete(Localname, recursive:=True)
                End If
            End If
            SecDir = GUIDname
        Else
            SecDir = Localname
        End If
        If Not Directory.Exists(SecDir) Then
            Directory.CreateDirectory(SecDir)
        End If
        IniDir = IniDirectory

        ' iniFile_Sec reads the SecDir copy and iniFile_Loc the IniDir copy; the directories must
        ' already exist by this point.
        iniFile_Sec = New IniFile8.IniFile(IO.Path.Combine(SecDir, iniName))
        iniFile_Loc = New IniFile8.IniFile(IO.Path.Combine(IniDir, iniName))
    End Sub

    ''' <summary>
    ''' Order matters: the date check fills the fields the dialog shows, the password dialog can end
    ''' the process, and the version check runs last. Every version mismatch only shows a message
    ''' and lets startup continue.
    ''' </summary>
    Public Sub CheckSecurity(ByVal icon As System.Drawing.Icon, ByVal Title As String)

        CheckSecurityDate()

        If CheckStatus <> "OK" Then
            ShowSecurityDialog(icon, Title, "Start")
        Else
            ' ExpirationDateDay is non-empty only when CheckStatus is "OK", which this branch
            ' guarantees.
            Dim ExpireDate As Date = ExpirationDateDay
            ' Warns from six weeks before expiry. With the expiry 30 days away DateDiff gives 30,
            ' which is below 42, so the dialog opens even though the license is valid.
            If DateDiff(DateInterval.Day, Now, ExpireDate) < 42 Then
                ShowSecurityDialog(icon, Title, "Start")
            End If
        End If

        ' Cancelling the password dialog ends the whole process with exit code 0.
        If Not CheckPassword(icon) Then
            Environment.Exit(0)
        End If

        ' 古いバージョンがインストールされている場合にメッセージを表示する
        Dim CurrentVersion() As String = GetApplicationVersion().Split(".")
        ' The FVS value was encrypted with a key that includes the SID end date's ticks, so it
        ' decrypts only while the same license end date is in force.
        Dim SecID As String = iniFile_Sec.ReadString("LIF", "SID", "")
        Dim EndDate As Date = CDate(GetSecurityDates(SecID, Date.MinValue, Date.MaxValue)(1))
        Dim VerKey As String = GetEncryptWProtectKEY(EndDate)
        Dim FirstVersion() As String = Split(DecryptString(iniFile_Sec.ReadString("LIF", "FVS", "ERROR"), VerKey), ".")
        If CurrentVersion.Length = FirstVersion.Length Then
            For k As Integer = 0 To FirstVersion.Length - 1
                If Val(CurrentVersion(k)) < Val(FirstVersion(k)) Then
                    MsgBox("Currently running " & AppTitle & " is an old version." & vbCrLf &
                         "The latest version has been released." & vbCrLf &
                         "Contact your administrator." & vbCrLf & vbCrLf &
                         "Old : Ver " & CurrentVersion(0) & "." & CurrentVersion(1) & "." & CurrentVersion(2) & "." & CurrentVersion(3) & vbCrLf &
                         "New : Ver " & FirstVersion(0) & "." & FirstVersion(1) & "." & FirstVersion(2) & "." & FirstVersion(3), vbExclamation)
                    Exit Sub
                ElseIf Val(CurrentVersion(k)) > Val(FirstVersion(k)) Then
                    Exit For
                End If
            Next
        Else
            ' Reached whenever the two version strings have a different number of dot-separated
            ' parts.
            MsgBox("Version of " & AppTitle & " currently running does not match the license information ." & vbCrLf &
                         "Contact your license administrator.", vbExclamation)
        End If

    End Sub


    ''' <summary>
    ''' Returns True only when the password dialog closes with DialogResult.OK; the form is disposed
    ''' either way.
    ''' </summary>
    Public Function CheckPassword(ByVal icon As System.Drawing.Icon) As Boolean

        Dim _ret As Boolean = False
        Using form As New frmSecurityCheckPassword(IniDir)
            form.Icon = icon
            If form.ShowDialog = DialogResult.OK Then
                _ret = True
            End If
        End Using

        Return _ret

    End Function

    ''' <summary>
    ''' Converts a non-negative SourceValue to base-X digits, most significant first, each stored as
    ''' a Byte. For 100 with X=36: 100\36=2 rem 28, giving {28,2}, reversed to {2,28}. A value below
    ''' X gains a leading zero: 5 gives {0,5}.
    ''' </summary>
    Public Function GetChangeValue(ByVal SourceValue As Integer, ByVal X As Integer) As Byte()

        Dim RetValues() As Byte = Nothing
        Dim Values() As Integer = Nothing
        Dim Pcd As Integer
        Dim Mod_ As Integer

        Pcd = SourceValue \ X
        Mod_ = SourceValue Mod X

        If IsNothing(Values) Then
            ReDim Values(0)
        Else
            ReDim Preserve Values(Values.Length)
        End If
        Values(Values.Length - 1) = Mod_

        If Pcd < X Then

            If IsNothing(Values) Then
                ReDim Values(0)
            Else
                ReDim Preserve Values(Values.Length)
            End If
            Values(Values.Length - 1) = Pcd

        End If

        ' Keeps dividing while the quotient is still a full digit. The last quotient is appended
        ' as the top digit once it drops below X.
        While Pcd >= X
            SourceValue = Pcd
            Pcd = SourceValue \ X
            Mod_ = SourceValue Mod X
            ReDim Preserve Values(Values.Length)
            Values(Values.Length - 1) = Mod_

            If Pcd < X Then
                ReDim Preserve Values(Values.Length)
                Values(Values.Length - 1) = Pcd
            End If
        End While

        ' Values were collected least significant first, so they are copied back in reverse.
        ReDim RetValues(Values.Length - 1)
        For i As Integer = Values.Length - 1 To 0 Step -1
            RetValues(RetValues.Length - 1 - i) = Values(i)
        Next

        Return RetValues
    End Function

    ''' <summary>
    ''' Inverse of GetChangeValue: it sums digit × X^position. For {2,28} with X=36 this is 2×36 +
    ''' 28 = 100, and leading zeros add nothing. The ^ operator works in Double, and the sum is
    ''' converted back to Integer.
    ''' </summary>
    Public Function GetSourceValue(ByVal ChangeValue() As Byte, ByVal X As Integer) As Integer

        Dim RetValue As Integer = 0
        For i As Integer = 0 To ChangeValue.Length - 1
            RetValue += ChangeValue(i) * X ^ (ChangeValue.Length - 1 - i)
        Next

        Return RetValue

    End Function

    ''' <summary>
    ''' Encodes a date as yyyyMMdd × a random key from 1 to 35, written in base 36. The product fits
    ''' in an Integer while yyyyMMdd stays at or below 61356675, that is, for years below 6136.
    ''' </summary>
    Public Function GetSecurityInfo(ByVal SourceDate As Date) As SecurityInfo

        Dim RetInfo As New SecurityInfo

        RetInfo.SourceValue = Val(Format(SourceDate, "yyyyMMdd"))
        ' The key is never 0, so GetSecurityDate can always divide by it for IDs built here.
        RetInfo.KeyValue = GetRandomNumber(35)
        RetInfo.CodeValue = RetInfo.SourceValue * RetInfo.KeyValue
        RetInfo.Bytes = GetChangeValue(RetInfo.CodeValue, 36)
        RetInfo.Code = ""
        For i As Integer = 0 To RetInfo.Bytes.Length - 1
            If RetInfo.Bytes(i) >= 10 Then
                ' Digits 10 to 35 become letters: 10+55 is "A" and 35+55 is "Z"; lower digits are
                ' appended as decimal text.
                RetInfo.Code &= Chr(RetInfo.Bytes(i) + 55)
            Else
                RetInfo.Code &= RetInfo.Bytes(i)
            End If
        Next
        If RetInfo.KeyValue >= 10 Then
            RetInfo.KeyChar = Chr(RetInfo.KeyValue + 55)
        Else
            RetInfo.KeyChar = CStr(RetInfo.KeyValue)
        End If

        Return RetInfo

    End Function

    ''' <summary>
    ''' Produces "KKKKab-code1-code2", where a and b are the key characters of the two dates.
    ''' GetSecurityDate reads them back from positions 5 and 6 of the first segment.
    ''' </summary>
    Public Function GetSecurityID(ByVal SourceDate1 As Date, ByVal SourceDate2 As Date) As String

        Dim RetSecurityID As String

        Dim SecurityInfo1 As SecurityInfo = GetSecurityInfo(SourceDate1)
        Dim SecurityInfo2 As SecurityInfo = GetSecurityInfo(SourceDate2)

        Dim KeyCode As String = GetKeyCode(SecurityInfo1.KeyChar, SecurityInfo2.KeyChar)

        RetSecurityID = KeyCode & "-" & SecurityInfo1.Code & "-" & SecurityInfo2.Code
        GetSecurityID = RetSecurityID

    End Function

    ''' <summary>
    ''' Four random base-36 characters (never "0", since GetRandomNumber starts at 1) are placed
    ''' before the two key characters, so the key code is always six characters long.
    ''' </summary>
    Public Function GetKeyCode(ByVal KeyChar1 As Char, ByVal KeyChar2 As Char) As String

        Dim RetKeyCode As String

        Dim randomNumber(4) As Integer
        Dim Charactor(4) As String
        For i As Integer = 0 To randomNumber.Length - 1
            randomNumber(i) = GetRandomNumber(35)
            Charactor(i) = GetChar_BaseNumber36(randomNumber(i))
        Next

        RetKeyCode = Charactor(0) & Charactor(1) & Charactor(2) & Charactor(3) & KeyChar1 & KeyChar2
        GetKeyCode = RetKeyCode

    End Function

    Public Function GetChar_BaseNumber36(ByVal Number As Integer) As Char

        Dim RetChar As Char

        If Number >= 10 Then
            RetChar = Chr(Number + 55)
        Else
            RetChar = Number.ToString
        End If

        Return RetChar

    End Function

    ''' <summary>
    ''' Rnd returns a value in [0,1), so the result runs from 1 to Max. With Max=35, Rnd 0 gives 1
    ''' and Rnd 0.999 gives 35.
    ''' </summary>
    Private Function GetRandomNumber(ByVal Max As Integer) As Integer

        Dim RetRandomNumber As Integer
        RetRandomNumber = Int(Max * Rnd() + 1)

        Return RetRandomNumber

    End Function

    ''' <summary>
    ''' Inverse of GetSecurityID: it returns the two yyyyMMdd integers, or -1 for both on any error.
    ''' Genuine codes divide exactly by their key; for example, a code value of 100 with key 4 gives
    ''' 25.
    ''' </summary>
    Public Function GetSecurityDate(ByVal SourceID As String) As Integer()

        Dim RetSercurityDate(1) As Integer

        Try
            Dim wStr1 As String
            Dim wStr2 As String
            Dim wKey1 As Integer
            Dim wKey2 As Integer

            Dim SercurityArray() As String = SourceID.Split("-")

            wStr1 = Mid(SercurityArray(0), 5, 1)
            wStr2 = Mid(SercurityArray(0), 6, 1)

            ' Characters with a code of 65 or more are read as letters (A=10); anything else goes
            ' through Val as a decimal digit.
            If Asc(wStr1) >= 65 Then
                wKey1 = Asc(wStr1) - 55
            Else
                wKey1 = Val(wStr1)
            End If
            If Asc(wStr2) >= 65 Then
                wKey2 = Asc(wStr2) - 55
            Else
                wKey2 = Val(wStr2)
            End If

            Dim wChangeValue1(SercurityArray(1).Length - 1) As Byte
            Dim wChangeValue2(SercurityArray(2).Length - 1) As Byte
            Dim wStr As String
            Dim wSourceValue1 As Integer
            For i As Integer = 0 To wChangeValue1.Length - 1
                wStr = Mid(SercurityArray(1), i + 1, 1)
                If Asc(wStr) >= 65 Then
                    wChangeValue1(i) = Asc(wStr) - 55
                Else
                    wChangeValue1(i) = Val(wStr)
                End If
            Next
            For i As Integer = 0 To wChangeValue2.Length - 1
                wStr = Mid(SercurityArray(2), i + 1, 1)
                If Asc(wStr) >= 65 Then
                    wChangeValue2(i) = Asc(wStr) - 55
                Else
                    wChangeValue2(i) = Val(wStr)
                End If
            Next

            wSourceValue1 = GetSourceValue(wChangeValue1, 36)
            Dim wSourceValue2 As Integer = GetSourceValue(wChangeValue2, 36)

            ' The / operator divides in Double and the result is rounded into Integer. A key of 0
            ' gives a non-finite quotient whose conversion throws, which lands in the Catch below.
            RetSercurityDate(0) = wSourceValue1 / wKey1
            RetSercurityDate(1) = wSourceValue2 / wKey2
        Catch ex As Exception
            RetSercurityDate(0) = -1
            RetSercurityDate(1) = -1
        End Try

        Return RetSercurityDate

    End Function

    ''' <summary>
    ''' Returns a two-element Date array typed as Object; each default survives unless its half
    ''' decodes to an 8-digit number. A -1 result has two characters, so the defaults stay. An
    ''' impossible month or day makes New Date throw, and that exception is not caught here.
    ''' </summary>
    Public Function GetSecurityDates(ByVal SecurityID As String,
                 ByVal DefaultStartDate As Date,
                 ByVal DefaultEndDate As Date) As Object

        Dim RetOb(1) As Date
        RetOb(0) = DefaultStartDate
        RetOb(1) = DefaultEndDate

        Dim wYYYY As Integer
        Dim wMM As Integer
        Dim wDD As Integer

        Dim wStartDate As Date
        Dim wEndDate As Date

        Dim SecurityArray() As String = SecurityID.Split("-")

        If SecurityArray.Length = 3 Then
            If SecurityArray(0).Length = 6 Then
                Dim wDate() As Integer = GetSecurityDate(SecurityID)
                If wDate(0).ToString.Length = 8 Then
                    wYYYY = CInt(wDate(0).ToString.Substring(0, 4))
                    wMM = CInt(wDate(0).ToString.Substring(4, 2))
                    wDD = CInt(wDate(0).ToString.Substring(6, 2))
                    wStartDate = New Date(wYYYY, wMM, wDD)
                    RetOb(0) = wStartDate
                End If
                If wDate(1).ToString.Length = 8 Then
                    wYYYY = CInt(wDate(1).ToString.Substring(0, 4))
                    wMM = CInt(wDate(1).ToString.Substring(4, 2))
                    wDD = CInt(wDate(1).ToString.Substring(6, 2))
                    wEndDate = New Date(wYYYY, wMM, wDD)
                    RetOb(1) = wEndDate
                End If
            End If
        End If

        Return RetOb
    End Function

    ''' <summary>
    ''' The same EncryptWord and end date always give the same key, which ties ENV and FVS values to
    ''' one license period.
    ''' </summary>
    Public Function GetEncryptWProtectKEY(ByVal KeyDate As Date) As String
        Return EncryptWord & KeyDate.Ticks.ToString
    End Function

    ''' <summary>
    ''' Runs every license check in sequence. Each failure sets the messages and leaves with
    ''' CheckStatus "NG", and only full success ends with "OK". On success it also rewrites the LID
    ''' entry with today's date.
    ''' </summary>
    Public Sub CheckSecurityDate()
        If Not Directory.Exists(SecDir) Then
            Directory.CreateDirectory(SecDir)
        End If
        If Not Directory.Exists(IniDir) Then
            Directory.CreateDirectory(IniDir)
        End If
        ' The SecDir copy is the master. It overwrites the IniDir copy whenever that copy is
        ' missing or its last-write time differs in either direction.
        If File.Exists(SecDir & "\" & iniName) AndAlso Not File.Exists(IniDir & "\" & iniName) Then
            ' SEC.iniファイルを外部ディレクトリにコピー
            File.Copy(SecDir & "\" & iniName, IniDir & "\" & iniName, True)
        ElseIf File.Exists(SecDir & "\" & iniName) AndAlso File.Exists(IniDir & "\" & iniName) AndAlso
            File.GetLastWriteTime(SecDir & "\" & iniName) <> File.GetLastWriteTime(IniDir & "\" & iniName) Then
            ' SEC.iniファイルを外部ディレクトリにコピー
            File.Copy(SecDir & "\" & iniName, IniDir & "\" & iniName, True)
        End If

        ' Starts from the failing state, so every early Exit Sub below leaves "NG".
        CheckStatus = "NG"
        LicenseStatus = "License invalid"
        Issuance = ""
        ExpirationDateDay = ""
        LicenseMsg1 = ""
        LicenseMsg2 = ""
        MSGID = ""

        Dim SecID As String = iniFile_Sec.ReadString("LIF", "SID", Nothing)
        ' In Visual Basic, comparing a string with Nothing using = is also true for an empty
        ' string, so an empty SID counts as missing too.
        If SecID = Nothing Then
            LicenseMsg1 = "Locked by security."
            LicenseMsg2 = "To start you need to activate the license."
            MSGID = "L01"
            Exit Sub
        End If

        Dim SecString As String
        Dim SecArray() As String
        Dim SecID_Deactivation As String
        Dim SecDate() As Integer
        ' Deactivate leaves a subdirectory whose name is "SID-keycode-code" reversed, with five
        ' dash parts once reversed back. A name that reverses to text starting with the current
        ' SID marks this license as deactivated.
        Dim SecDirArray As String() = Directory.GetDirectories(SecDir)
        For Each Directory_Sec As String In SecDirArray
            SecString = New String(Path.GetFileNameWithoutExtension(Directory_Sec).Reverse.ToArray)
            SecArray = SecString.Split("-")
            If SecArray.Length = 5 AndAlso SecString.IndexOf(SecID) = 0 Then
                ' Rebuilds an ID from the deactivation key code and the SID's first code. The
                ' fifth key character is the SID's first key and the sixth belongs to the creation
                ' code, so SecDate(1) is the deactivation date as yyyyMMdd.
                SecID_Deactivation = String.Join("-", {SecArray(3), SecArray(1), SecArray(4)})
                SecDate = GetSecurityDate(SecID_Deactivation)
                LicenseMsg1 = "License deactivation has been executed. (" & SecDate(1) & ")"
                LicenseMsg2 = "You need a new license to get started."
                MSGID = "L01_d"
                Exit Sub
            End If
        Next

        ' 起動日と有効期限にあるか有効期限が切れていないか？
        Dim StartDate As Date = Date.MaxValue
        Dim EndDate As Date = Date.MinValue
        Dim wDate() As Date
        ' The defaults are reversed on purpose (start MaxValue, end MinValue), so an SID that
        ' cannot be decoded fails the range test and gives L03.
        wDate = GetSecurityDates(SecID, StartDate, EndDate)
        StartDate = wDate(0)
        EndDate = wDate(1)
        Dim wStartDate As Date = StartDate
        Dim wEndDate As Date = EndDate
        If wStartDate <= Today AndAlso Today <= wEndDate Then
            ' The license runs until 9 hours after midnight of the end date. At 08:00 on that day
            ' 3600 seconds remain, so the status is OK; from 09:00 the difference is 0 or less,
            ' giving L02.
            Select Case DateDiff(DateInterval.Second, Now, wEndDate.AddHours(+9))
                Case <= 0
                    LicenseMsg1 = "Locked by security."
                    LicenseMsg2 = "To start you need to update the license."
                    MSGID = "L02"
                    Exit Sub
                Case Is > 0
                    CheckStatus = "OK"
                    Issuance = Format(StartDate, "yyyy/MM/dd")
                    ExpirationDateDay = Format(EndDate, "yyyy/MM/dd") & " AM 9:00"
            End Select
        Else
            ' 有効期限ではない
            LicenseMsg1 = "Locked by security."
            LicenseMsg2 = "To start you need to update the license."
            MSGID = "L03"
            Exit Sub
        End If

        ' Binds the license to one Windows account. ENV/COM and ENV/USR hold the domain and user
        ' name encrypted with VerKey. A missing COM gives U03, a missing USR gives U02, and a
        ' mismatch gives U01.
        If CheckStatus = "OK" Then
            ' このコンピュータで有効なIDか
            CheckStatus = "NG"
            Dim VerKey As String = GetEncryptWProtectKEY(EndDate)
            Dim cmpDomain As String = Environment.UserDomainName
            Dim cmpUser As String = Environment.UserName
            Dim encComputer As String = iniFile_Sec.ReadString("ENV", "COM", "")
            Dim encUser As String = iniFile_Sec.ReadString("ENV", "USR", "")
            If encComputer <> "" Then
                encComputer = DecryptString(encComputer, VerKey)
                If encUser <> "" Then
                    encUser = DecryptString(encUser, VerKey)
                    If encComputer <> cmpDomain OrElse encUser <> cmpUser Then
                        LicenseMsg1 = "Security information is invalid."
                        LicenseMsg2 = "To start you need to update the license."
                        MSGID = "U01"
                        Exit Sub
                    End If
                    CheckStatus = "OK"
                Else
                    LicenseMsg1 = "Security information is invalid."
                    LicenseMsg2 = "To start you need to update the license."
                    MSGID = "U02"
                    Exit Sub
                End If
            Else
                LicenseMsg1 = "Security information is invalid."
                LicenseMsg2 = "To start you need to update the license."
                MSGID = "U03"
                Exit Sub
            End If
        End If

        ' LID stores an ID whose second date is the day of the last successful check. That date
        ' lying after today means the clock went backwards, and the check then needs a network
        ' time within one day of the local clock.
        If CheckStatus = "OK" Then
            CheckStatus = "NG"
            ' サーバーのIDと比較 サーバーに接続できない場合はセキュリティを解除しない
            Dim SERVER_ID As String = iniFile_Sec.ReadString("LIF", "LID", "")
            Dim SERVER_StartDate As Date
            If SERVER_ID <> "" Then
                ' An LID that cannot be decoded keeps the MaxValue default, which is always later
                ' than today and forces the time-server path. OrElse skips the time-server query
                ' when the date is not in the future, and any exception from GetNTP_DateTime
                ' leaves this method uncaught.
                SERVER_StartDate = GetSecurityDates(SERVER_ID, Date.MinValue, Date.MaxValue)(1)
            Else
                SERVER_StartDate = Today
            End If

            '日付変更チェックとNTPによるネット確認
            If SERVER_StartDate <= Today OrElse (My.Computer.Network.IsAvailable AndAlso
            Math.Abs(DateDiff(DateInterval.Day, Now, GetNTP_DateTime())) <= 1) Then
                Dim wSourceDate1 As Date = SERVER_StartDate
                ' Formatting Now and converting it back drops the time of day, so only today's
                ' date goes into the new ID.
                Dim wSourceDate2 As Date = Format(Now, "yyyy/MM/dd")
                Dim LocalHashedID As String = GetSecurityID(wSourceDate1, wSourceDate2)
                ' Saving today's date here lets the next start detect a clock set back to before
                ' this run.
                iniFile_Sec.WriteString("LIF", "LID", LocalHashedID)

                LicenseStatus = "License expiration"
                CheckStatus = "OK"
            Else
                LicenseMsg1 = "System time has been changed."
                LicenseMsg2 = "The start-up to return to normal time to , you need authentication by NTP."
                MSGID = "S01"
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    ''' The dialog is modal, so this returns only after it closes. The form is then disposed and
    ''' frmSecDialog is reset to Nothing.
    ''' </summary>
    Public Sub ShowSecurityDialog(ByVal icon As System.Drawing.Icon, ByVal Title As String, ByVal strStatus As String)

        If IsNothing(frmSecDialog) Then
            frmSecDialog = New frmSecurityLicenseInfo(IniDir)
            frmSecDialog.Icon = icon
            frmSecDialog.Text = Title
            frmSecDialog.Tag = strStatus

            frmSecDialog.lblApplicationName.Text = AppTitle
            frmSecDialog.lblStartus.Text = LicenseStatus
            frmSecDialog.lblIssuance.Text = Issuance
            frmSecDialog.lblExpirationDateDay.Text = ExpirationDateDay

            ' The message box is filled only when a check left a message or code behind.
            If LicenseMsg1 <> "" OrElse
               LicenseMsg2 <> "" OrElse
               MSGID <> "" Then
                frmSecDialog.txtMessage.Text = LicenseMsg1 & vbCrLf & LicenseMsg2 & vbCrLf & "(" & MSGID & ")"
            End If

            frmSecDialog.ShowDialog()
            iniFile_Sec = frmSecDialog.SEC.iniFile_Sec
            frmSecDialog.Dispose()
            frmSecDialog = Nothing
        Else
            frmSecDialog.Activate()
        End If

    End Sub

    ''' <summary>
    ''' DES with the key's UTF-8 bytes folded to the provider's key length, and the same bytes used
    ''' as the IV; the result is Base64 text. An empty key returns the input unchanged.
    ''' </summary>
    Public Function EncryptString(ByVal str As String, ByVal key As String) As String

        If key = "" Then
            EncryptString = str
            Exit Function
        End If
        '文字列をバイト型配列に変換する
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(str)

        'DESCryptoServiceProviderオブジェクトの作成
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
        '共有鍵を設定する
        '鍵を渡す
        Dim keyByte As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        ' A fresh provider already holds a generated key, so its length gives the size that
        ' ResizeBytesArray must produce; the IV length is read the same way.
        des.Key = ResizeBytesArray(keyByte, des.Key.Length)
        '初期化ベクタを渡す
        des.IV = ResizeBytesArray(keyByte, des.IV.Length)

        'ICryptoTransformオブジェクト
        'CryptoStreamオブジェクト
        Dim ms As New System.IO.MemoryStream()
        Dim encStream As New System.Security.Cryptography.CryptoStream(
            ms, des.CreateEncryptor(),
            System.Security.Cryptography.CryptoStreamMode.Write)
        '書き込む
        encStream.Write(strBytes, 0, strBytes.Length)
        ' Without FlushFinalBlock the padded final block would still be inside the CryptoStream
        ' and missing from ms.ToArray.
        encStream.FlushFinalBlock()
        'とりあえず、MemoryStreamに書かれたものをbytes配列に変換
        Dim encrypted As Byte() = ms.ToArray()
        '閉じる
        encStream.Close()
        ms.Close()

        Return System.Convert.ToBase64String(encrypted)

    End Function

    ''' <summary>
    ''' Mirror of EncryptString and needs the same key text. Invalid Base64 makes FromBase64String
    ''' throw before the Try. A failure while reading the decrypted stream is swallowed and yields
    ''' an empty string.
    ''' </summary>
    Public Function DecryptString(ByVal str As String, ByVal key As String) As String

        If key = "" Then
            DecryptString = str
            Exit Function
        End If

        'DESCryptoServiceProviderオブジェクトの作成
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
        'うまく複合できるか分からないが、鍵を小さくしてみる
        Dim keyByte As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        '共有鍵を設定する
        des.Key = ResizeBytesArray(keyByte, des.Key.Length)
        '初期化ベクタを設定する
        des.IV = ResizeBytesArray(keyByte, des.IV.Length)

        'Stringをバイト型配列にする
        Dim strBytes As Byte() = System.Convert.FromBase64String(str)
        '復号化する
        Dim ms As New System.IO.MemoryStream(strBytes)
        'ICryptoTransformオブジェクト
        Dim decStream As New System.Security.Cryptography.CryptoStream(
            ms, des.CreateDecryptor(),
            System.Security.Cryptography.CryptoStreamMode.Read)
        '読み込む
        Dim sr As New System.IO.StreamReader(
            decStream, System.Text.Encoding.UTF8)
        ' Holds the decrypted text and stays empty when ReadToEnd throws.
        Dim dispose As String = ""
        Try
            dispose = sr.ReadToEnd()
            '閉じる
            sr.Close()
            decStream.Close()
        Catch ex As Exception
        End Try

        ms.Close()

        Return dispose
    End Function

    ''' <summary>
    ''' Fits key bytes to newSize. Shorter input is zero-padded, and longer input is XOR-folded
    ''' cyclically: with 10 bytes into 8, bytes 8 and 9 are XORed into positions 0 and 1.
    ''' </summary>
    Private Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()

        Dim wpos As Integer

        Dim newBytes As Byte() = New Byte(newSize - 1) {}
        If bytes.Length <= newSize Then
            '新しいサイズの方が大きいか同じ時
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            wpos = 0
            '新しいサイズの方が小さい時
            For i As Integer = 0 To bytes.Length - 1
                newBytes(wpos) = newBytes(wpos) Xor bytes(i)
                wpos += 1
                If wpos >= newBytes.Length Then
                    wpos = 0
                End If
            Next
        End If

        Return newBytes

    End Function

    ''' <summary>
    ''' When the file cannot be opened, the error text is shown in a message box and nothing is
    ''' written.
    ''' </summary>
    Public Sub SaveNodeIdFile(ByVal FilePath As String)

        Dim wFile As StreamWriter
        Try
            wFile = New StreamWriter(FilePath, False, General_TextEncoding.GetEncoding)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation)
            Exit Sub
        End Try

        wFile.Write(GetNodeID)
        wFile.Close()

    End Sub

    Public Function GetNodeID() As String

        Dim cmpDomain As String = Environment.UserDomainName
        Dim cmpUser As String = Environment.UserName
        Dim cmp As String = cmpDomain & "\" & cmpUser

        'ユーザー名を暗号化
        Dim encText As String = EncryptString(cmp, EncryptWord)

        'バイト配列に変換する
        Dim Bin() As Byte
        ReDim Bin(encText.Length - 1)

        Dim SourceValue() As Integer
        Dim keta As Integer = 4
        ' Rounds up to whole groups: 24 characters give 6 groups and 25 give 7.
        If Bin.Length Mod keta = 0 Then
            ReDim SourceValue(Bin.Length \ keta - 1)
        Else
            ReDim SourceValue(Bin.Length \ keta)
        End If

        '文字列を数字に変換し、加算する
        Dim Count As Integer = 0
        Dim Pos As Integer = -1
        For i As Integer = 0 To Bin.Length - 1
            ' Indexing from the end means i=0 takes the last character of encText.
            Bin(i) = Asc(encText.Substring(encText.Length - i - 1, 1))
            ' Bin の_nが4個ごとに加算元の配列をカウントアップ
            If i Mod keta = 0 Then
                Count = 0
                Pos += 1
            End If
            '100の位〜1の位の数字を１桁づつ加算
            SourceValue(Pos) += 100 ^ Count * Bin(i)
            ' Each group holds code × 100^position. For codes 65, 66, 67, 68 this is 65 + 6600 +
            ' 670000 + 68000000 = 68676665, well within Integer range.
            Count += 1
        Next

        '数値を３６進数に変換
        Array.Reverse(SourceValue)
        Dim Values(SourceValue.Length - 1) As String
        For i As Integer = 0 To Values.Length - 1
            Values(i) = ConvertToString(SourceValue(i), 36)
        Next

        Return String.Join("-", Values)

    End Function

    ''' <summary>
    ''' Base 36 uses GetChangeValue and therefore keeps its leading zero for small values (5 becomes
    ''' "05"). Bases 2, 8, 10 and 16 use Convert.ToString; any other base returns the decimal text.
    ''' </summary>
    Public Function ConvertToString(ByVal SrcNumber As Integer,
                                    ByVal toBase As Integer) As String

        Dim RetString As String = ""

        Select Case toBase
            Case 36
                Dim Work() As Byte = GetChangeValue(SrcNumber, toBase)
                For i As Integer = 0 To Work.Length - 1
                    If Work(i) >= 10 Then
                        RetString &= Chr(Work(i) + 55)
                    Else
                        RetString &= Work(i)
                    End If
                Next

            Case 2, 8, 10, 16
                RetString = Convert.ToString(SrcNumber, toBase)

            Case Else
                RetString = SrcNumber

        End Select

        Return RetString

    End Function

    ' 文字列を数値に変換するための関数
    Public Function ConvertToInt(ByVal srcString As String,
                                 ByVal fromBase As Integer) As Integer

        ' Base 36 is decoded with the same letter rule as GetSecurityDate; unsupported bases
        ' return -1.
        Select Case fromBase
            Case 36
                Dim Work(srcString.Length - 1) As Byte
                For i As Integer = 0 To srcString.Length - 1
                    Dim wStr As String = srcString.Substring(i, 1)
                    If Asc(wStr) >= 65 Then
                        Work(i) = Asc(wStr) - 55
                    Else
                        Work(i) = Val(wStr)
                    End If
                Next
                Return GetSourceValue(Work, 36)

            Case 2, 8, 10, 16
                Return Convert.ToInt32(srcString, fromBase)

            Case Else
                Return -1

        End Select

    End Function

    ''' <summary>
    ''' Needs a product name made of five dash-separated 5-character segments, and returns an empty
    ''' string otherwise. The last segment's characters, read as base-36 digits, pick five
    ''' characters from a 6×6 grid of the segments extended with checksums.
    ''' </summary>
    Public Function GetProjectKey(ByVal FilePath As String) As String

        Dim AsmName() As String = FileVersionInfo.GetVersionInfo(FilePath).ProductName.Split("-")
        Dim dispose(4) As String

        Dim binKey(4) As Integer
        Dim numKey(4) As Integer

        Dim Count As Integer
        Dim Sum As Integer
        Dim Mod_ As Integer
        Dim ASCode As Integer
        Dim Char1 As String
        Dim Char2 As String = ""

        If AsmName.Length = 5 AndAlso
           AsmName(0).Length = 5 AndAlso
           AsmName(1).Length = 5 AndAlso
           AsmName(2).Length = 5 AndAlso
           AsmName(3).Length = 5 AndAlso
           AsmName(4).Length = 5 Then
            dispose(0) = AsmName(4).Substring(0, 1)
            dispose(1) = AsmName(4).Substring(1, 1)
            dispose(2) = AsmName(4).Substring(2, 1)
            dispose(3) = AsmName(4).Substring(3, 1)
            dispose(4) = AsmName(4).Substring(4, 1)
            For i As Integer = 0 To binKey.Length - 1
                ' Characters other than 0-9 and A-Z leave their index at 0.
                binKey(i) = Asc(dispose(i))
                If binKey(i) >= Asc("0") AndAlso binKey(i) <= Asc("9") Then
                    numKey(i) = binKey(i) - Asc("0")
                ElseIf binKey(i) >= Asc("A") AndAlso binKey(i) <= Asc("Z") Then
                    numKey(i) = binKey(i) - Asc("A") + 10
                End If
            Next

            ' Adds an empty sixth row that receives the column checksums.
            ReDim Preserve AsmName(AsmName.Length)

            '縦計算
            For j As Integer = 0 To AsmName(0).Length - 1
                Sum = 0
                ' Sums each column of the first five rows only; the upper bound Length-2 excludes
                ' the new row. A sum with remainder 11 mod 36 becomes "B".
                For i As Integer = 0 To AsmName.Length - 2
                    Sum += Asc(AsmName(i)(j))
                Next
                Mod_ = Sum Mod 36
                If Mod_ <= 9 Then
                    ASCode = Asc("0") + Mod_
                Else
                    ASCode = Asc("A") + Mod_ - 10
                End If
                AsmName(AsmName.Length - 1) &= Chr(ASCode)
            Next

            '横計算
            For i As Integer = 0 To AsmName.Length - 1
                Count = 0
                For j As Integer = 0 To AsmName(i).Length - 1
                    Count += Asc(AsmName(i)(j))
                Next
                Mod_ = Count Mod 36
                If Mod_ <= 9 Then
                    ASCode = Asc("0") + Mod_
                Else
                    ASCode = Asc("A") + Mod_ - 10
                End If
                AsmName(i) &= Chr(ASCode)
            Next

            Char1 = String.Join("", AsmName)

            For i As Integer = 0 To numKey.Length - 1
                If numKey(i) < Char1.Length Then
                    Char2 = Char2 & Char1(numKey(i))
                End If
            Next

        End If

        Return Char2

    End Function

    ''' <summary>
    ''' Requires the executing assembly to carry a GuidAttribute; without one, Value is read on
    ''' Nothing.
    ''' </summary>
    Public Function GetGuid() As String
        Return DirectCast(System.Attribute.GetCustomAttribute(
            System.Reflection.Assembly.GetExecutingAssembly(),
            GetType(System.Runtime.InteropServices.GuidAttribute)
            ), System.Runtime.InteropServices.GuidAttribute).Value
    End Function

    ''' <summary>
    ''' Sends a 48-byte request to an NTP server and converts the 32-bit big-endian seconds count at
    ''' offset 40, counted from 1900-01-01, to local time. Receive blocks with no timeout until a
    ''' reply arrives.
    ''' </summary>
    Public Function GetNTP_DateTime() As DateTime

        Const NTP_Server As String = "ntp.nict.jp"
        Const NTP_Port As Integer = 123

        Dim ip As Net.IPEndPoint
        Dim udp As Net.Sockets.UdpClient
        Dim byt As Byte()

        ip = New Net.IPEndPoint(Net.IPAddress.Any, 0)
        udp = New Net.Sockets.UdpClient(ip)
        byt = New Byte(47) {}

        byt(0) = &HB
        udp.Send(byt, byt.GetLength(0), NTP_Server, NTP_Port)
        byt = udp.Receive(ip)

        Dim n As Int64, d As Int64, h As Int64, m As Int64, s As Int64
        n = CLng(byt(40) * 2 ^ 24 + byt(41) * 2 ^ 16 + byt(42) * 2 ^ 8 + byt(43))
        ' Splits the seconds so they can be added in parts. For example, n = 90061 gives d=1, h=1,
        ' m=1, s=1.
        d = n \ (24 * 3600)
        n = n Mod (24 * 3600)
        h = n \ 3600
        n = n Mod 3600
        m = n \ 60
        n = n Mod 60
        s = n

        Dim tm As Date = "1900/01/01"
        tm = tm.AddDays(d).AddHours(h).AddMinutes(m).AddSeconds(s)
        ' Only the whole hours of the local UTC offset are added; fractional seconds from the
        ' reply are ignored.
        tm = tm.AddHours(TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now).Hours)

        Return tm

    End Function

    ''' <summary>
    ''' Copies the date parts into SystemTime and calls SetLocalTime. wDayOfWeek stays 0, and the
    ''' Boolean result is discarded.
    ''' </summary>
    Private Sub SetSysTime(ByVal dtm As System.DateTime)
        Dim stm As SystemTime
        stm.wYear = dtm.Year
        stm.wMonth = dtm.Month
        stm.wDay = dtm.Day
        stm.wHour = dtm.Hour
        stm.wMinute = dtm.Minute
        stm.wSecond = dtm.Second
        stm.wMiliseconds = dtm.Millisecond

        SetLocalTime(stm)
    End Sub

    ''' <summary>
    ''' Records deactivation by creating the reversed "SID-keycode-code" directory that
    ''' CheckSecurityDate looks for. A stored SID is required, since Substring is called on it.
    ''' </summary>
    Public Sub Deactivate()

        If Not Directory.Exists(SecDir) Then
            Directory.CreateDirectory(SecDir)
        End If

        ' このコンピュータで有効なSecurefolder作成
        Dim SecID As String = iniFile_Sec.ReadString("LIF", "SID", Nothing)
        Dim CreateDate = GetSecurityInfo(Now)
        ' Character 5 of the SID is its first key, which lets GetSecurityDate decode the SID's
        ' first code. CreateDate.KeyChar decodes the current date's code.
        Dim SecID_Code As String = GetKeyCode(SecID.Substring(4, 1), CreateDate.KeyChar)
        Dim SecurityNodeID As String = String.Join("-", {SecID, SecID_Code, CreateDate.Code})
        Dim endSecDir As String = IO.Path.Combine(SecDir, New String(SecurityNodeID.Reverse.ToArray))
        If Not Directory.Exists(endSecDir) Then
            Directory.CreateDirectory(endSecDir)
        End If

    End Sub

End Class
