Option Explicit On

Imports System.IO

Public Class frmSecurityLicenseInfo
    ''' <summary>
    ''' Created once in the constructor and used by every handler. The three string fields below
    ''' take copies of its paths and ini name at that time, so they won't follow later changes to
    ''' SEC's own properties.
    ''' </summary>
    Public SEC As Security
    Public SecDir As String
    Public DummyDir As String
    Public IniName As String
    ''' <summary>
    ''' Set only when btnOperation is clicked while its caption is not "Close". FormClosing reads it
    ''' to decide whether closing the form ends the whole process.
    ''' </summary>
    Private blnCheck As Boolean = False

    Public Sub New(ByVal IniDirectory As String)

        InitializeComponent()

        SEC = New Security(IniDirectory)
        SecDir = SEC.SecDir
        DummyDir = SEC.IniDir
        IniName = SEC.iniName

    End Sub

    ''' <summary>
    ''' When the license status is OK, ChangeMSG sets the caption from the form's Tag. Clicking in
    ''' that state sets blnCheck, so FormClosing lets the application go on. With the caption
    ''' "Close", blnCheck stays False and closing exits the process.
    ''' </summary>
    Private Sub btnOperation_Click(sender As Object, e As EventArgs) Handles btnOperation.Click

        If btnOperation.Text <> "Close" Then
            blnCheck = True
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' LoadSecurityFile returns no result, so the refresh and the directory copy below run whether
    ''' or not it wrote anything. CheckSecurityDate runs before ChangeMSG so the labels show the new
    ''' state.
    ''' </summary>
    Private Sub btnOpenLicenseFile_Click(sender As Object, e As EventArgs) Handles btnOpenLicenseFile.Click

        OpenFileDialog1.Filter = SEC.AppTitle & " LicenseFile (*.lic)|*.lic"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        ' Clearing FileName stops the dialog from preselecting the previous choice.
        OpenFileDialog1.FileName = Nothing

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Call LoadSecurityFile(OpenFileDialog1.FileName)
            SEC.CheckSecurityDate()
            ChangeMSG(False)
            If Not System.IO.Directory.Exists(SecDir) Then
                Directory.CreateDirectory(SecDir)
            End If
            If Not System.IO.Directory.Exists(DummyDir) Then
                Directory.CreateDirectory(DummyDir)
            End If
            ' Copies the ini from SecDir into DummyDir and overwrites any older copy there.
            ' Nothing is copied when SecDir has no such file.
            If File.Exists(SecDir & "\" & SEC.iniName) Then
                File.Copy(SecDir & "\" & SEC.iniName, DummyDir & "\" & SEC.iniName, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads and validates a license file. Each failed check shows a message and returns before any
    ''' ini write, so only a file that passes every check changes stored license data.
    ''' </summary>
    Private Sub LoadSecurityFile(ByVal FilePath As String)

        Dim sr As StreamReader
        Try
            ' If the file can't be opened, only the exception message is shown.
            sr = New StreamReader(FilePath, General_TextEncoding.GetEncoding)
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' Piece 0 must be the header and piece 2 the encrypted payload. Fewer than 7 pieces
        ' rejects the file.
        Dim strFROMNodeID1() As String = sr.ReadToEnd().Split(vbCrLf)
        sr.Close()

        If strFROMNodeID1.Length < 7 Then
            MessageBox.Show("Can not update because of a problem with the configuration of the license file.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim wstrProductID As String
        Dim wstrKeyID As String
        Dim wstrNewID As String
        Dim wstrNewPWD As String
        Dim wstrNewFVS As String
        Dim wstrNewNID As String
        Dim strTOFROMNodeID1 As String
        Dim strKEYNID As String
        Dim lastdate As String

        wstrProductID = strFROMNodeID1(0)
        ' InStr returns 1 only when the header begins with the expected prefix. It returns 0 when
        ' the prefix is absent and a higher value when it appears later, and both are rejected.
        If InStr(wstrProductID, SEC.EntryAssemblyName & " LicenseFile") <> 1 Then
            MessageBox.Show("Can not update because the application information does not match.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Whatever remains after removing the prefix must be exactly 17 characters.
        wstrProductID = Replace(wstrProductID, SEC.EntryAssemblyName & " LicenseFile ", "")
        If wstrProductID.Length <> 17 Then
            MessageBox.Show("Can not update because the license key does not match.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        wstrKeyID = SEC.EncryptWord & Mid(wstrProductID, 1, 8)
        strKEYNID = SEC.EncryptWord

        wstrNewID = Nothing
        wstrNewPWD = Nothing
        wstrNewFVS = Nothing
        wstrNewNID = Nothing

        ' The payload is decrypted with EncryptWord alone. A Nothing result counts as a corrupt
        ' license.
        strTOFROMNodeID1 = SEC.DecryptString(strFROMNodeID1(2), strKEYNID)
        If IsNothing(strTOFROMNodeID1) Then
            MessageBox.Show("Can not update because of a problem with the license information.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Each payload line is matched by prefix at position 0 against one of four labels, and the
        ' rest of the line is trimmed. If a label appears twice, the later line wins. Lines with
        ' no known label are ignored.
        Dim strVarData() As String = strTOFROMNodeID1.Split(New String() {vbCrLf}, StringSplitOptions.None)

        For ix As Integer = 0 To strVarData.Length - 1
            Select Case True
                Case strVarData(ix).IndexOf("ID : ") = 0
                    wstrNewID = Trim(Replace(strVarData(ix), "ID : ", ""))

                Case strVarData(ix).IndexOf("認証パスワード : ") = 0
                    wstrNewPWD = Trim(Replace(strVarData(ix), "認証パスワード : ", ""))

                Case strVarData(ix).IndexOf("最新バージョン : ") = 0
                    wstrNewFVS = Trim(Replace(strVarData(ix), "最新バージョン : ", ""))

                Case strVarData(ix).IndexOf("NodeID : ") = 0
                    wstrNewNID = Trim(Replace(strVarData(ix), "NodeID : ", ""))
            End Select
        Next

        ' In VB an empty string equals Nothing, so an empty ID, password or version fails here
        ' just like a missing one. NodeID is optional.
        If wstrNewID = Nothing OrElse wstrNewPWD = Nothing OrElse wstrNewFVS = Nothing Then
            MessageBox.Show("Can not update because of a problem with the license information.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' A missing or empty NodeID also compares equal to "", so the machine check runs only when
        ' the payload names a NodeID.
        If wstrNewNID <> "" Then
            If wstrNewNID <> SEC.GetNodeID() Then
                MessageBox.Show("NodeID does not match.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' The check below runs only when LID holds a value. The second date parsed from it must
        ' not be after today. For example, if that date is tomorrow, DateDiff gives -1 and the
        ' file is rejected.
        lastdate = SEC.iniFile_Sec.ReadString("LIF", "LID", "")
        If lastdate <> "" Then
            Dim dt As Date = SEC.GetSecurityDates(lastdate, Date.MaxValue, Date.MaxValue)(1)
            If CInt(DateDiff(DateInterval.Day, dt, Today)) < 0 Then
                MessageBox.Show("License renewal is not possible retroactively to the past.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' dates(0) is the start of the new license and dates(1) its end. A license is accepted
        ' when start ≤ today ≤ end, and the current time is still before the end date plus 9
        ' hours.
        Dim dates As System.DateTime() = SEC.GetSecurityDates(wstrNewID, Date.MaxValue, Date.MaxValue)
        Dim dateT As System.DateTime = dates(0)
        Dim dateL As System.DateTime = dates(1)

        If Date.Compare(dateT, Today) <= 0 Then
            If Date.Compare(Today, dateL) <= 0 Then
                If DateDiff(DateInterval.Second, Now, dateL.AddHours(9)) > 0 Then
                    '使用可能
                    Dim wsKEY As String
                    Dim TmpScr As String
                    'iniファイル生成！
                    wsKEY = SEC.GetEncryptWProtectKEY(dateL)
                    ' The existing file at SecDir\IniName is deleted before the writes below.
                    TmpScr = Path.Combine(SEC.SecDir, IniName)
                    If File.Exists(TmpScr) Then
                        File.Delete(TmpScr)
                    End If
                    SEC.iniFile_Sec.WriteString("LIF", "SID", wstrNewID)
                    ' LID is written empty, so the date check above is skipped on the next load
                    ' unless something else fills LID.
                    SEC.iniFile_Sec.WriteString("LIF", "LID", "")
                    ' The password and version are encrypted with a key obtained from the end
                    ' date. Reading them back therefore needs that same date.
                    SEC.iniFile_Sec.WriteString("LIF", "PWD", SEC.EncryptString(wstrNewPWD, wsKEY))
                    SEC.iniFile_Sec.WriteString("LIF", "FVS", SEC.EncryptString(wstrNewFVS, wsKEY))
                    ' 追加ここから Win10対応
                    SEC.iniFile_Sec.WriteString("ENV", "COM", SEC.EncryptString(Environment.UserDomainName, wsKEY))
                    SEC.iniFile_Sec.WriteString("ENV", "USR", SEC.EncryptString(Environment.UserName, wsKEY))
                    ' 追加ここまで Win10対応
                    MessageBox.Show("License information has been updated.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    MessageBox.Show("License expiration date could not be updated because it has expired.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
        End If
        ' Reached when today is before the start date or after the end date.
        MessageBox.Show("Please check the expiration date of the license.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Exit Sub
    End Sub

    Private Sub lblMSG_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Refreshes every label from SEC. For an OK status it picks a warning band from the whole days
    ''' left: below 1 day it shows hours, minutes and seconds, below 7 and below 14 it shows red
    ''' text, and otherwise black. For example, 3 days left shows the red under-one-week message,
    ''' and 20 days shows no message.
    ''' </summary>
    Private Sub ChangeMSG(blnShowMsg As Boolean)

        lblNodeID.Text = SEC.GetNodeID

        lblApplicationName.ForeColor = Color.Black
        lblApplicationName.Text = SEC.AppTitle

        lblStartus.ForeColor = Color.Black
        lblStartus.Text = SEC.LicenseStatus

        lblIssuance.ForeColor = Color.Black
        lblIssuance.Text = SEC.Issuance

        lblExpirationDateDay.ForeColor = Color.Black
        lblExpirationDateDay.Text = SEC.ExpirationDateDay

        lblLeftTime.ForeColor = Color.Black
        lblLeftTime.Text = ""

        If SEC.CheckStatus = "OK" Then
            btnOperation.Text = Me.Tag.ToString

            Dim tmpdate As System.DateTime
            Dim wDay As Integer
            Dim wTime As String
            Dim TodayDate As System.DateTime

            tmpdate = SEC.ExpirationDateDay
            TodayDate = Now
            wDay = DateDiff(DateInterval.Day, TodayDate, tmpdate)
            If wDay < 1 Then
                ' Hours are shown in full, while minutes and seconds are taken mod 60, each padded
                ' to two digits. For example, 5 h 3 min 20 s left gives 05, 03 and 20.
                wTime = Format(DateDiff(DateInterval.Hour, TodayDate, tmpdate), "00") & " 時間 " &
                    Format(DateDiff(DateInterval.Minute, TodayDate, tmpdate) Mod 60, "00") & " 分 " &
                    Format(DateDiff(DateInterval.Second, TodayDate, tmpdate) Mod 60, "00") & " 秒"
                txtMessage.ForeColor = Color.Red
                txtMessage.Text = "License validity period is less than 1 day."
                lblLeftTime.ForeColor = Color.Red
                lblLeftTime.Text = "Remaining  " & wTime
            ElseIf wDay < 7 Then
                txtMessage.ForeColor = Color.Red
                txtMessage.Text = "License validity period is less than 1 weeks."
                lblLeftTime.ForeColor = Color.Red
                lblLeftTime.Text = "Remaining  " & wDay & " days"
            ElseIf wDay < 14 Then
                txtMessage.ForeColor = Color.Red
                txtMessage.Text = "License validity period is less than 2 weeks."
                lblLeftTime.ForeColor = Color.Red
                lblLeftTime.Text = "Remaining  " & wDay & " days"
            Else
                txtMessage.ForeColor = Color.Black
                txtMessage.Text = ""
                lblLeftTime.ForeColor = Color.Black
                lblLeftTime.Text = "Remaining " & wDay & " days"
            End If

        Else
            ' The "Close" caption makes FormClosing exit the process. The status reads expired
            ' only when txtMessage already holds exactly "Locked by security."; any other text
            ' gives invalid.
            btnOperation.Text = "Close"
            txtMessage.ForeColor = Color.Red
            lblStartus.ForeColor = Color.Red
            If txtMessage.Text = "Locked by security." Then
                lblStartus.Text = "License expired"
            Else
                lblStartus.Text = "License invalid"
                Exit Sub
            End If
        End If

    End Sub

    Private Sub frmSetSecurity_CheckDate_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub

    ''' <summary>
    ''' Closing goes ahead normally only if blnCheck is set or the caption is "OK". In every other
    ''' state, including the window's own close box with a "Start" caption, Environment.Exit(0) ends
    ''' the application.
    ''' </summary>
    Private Sub frmSetSecurity_Newdate_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        If blnCheck Then Exit Sub
        If btnOperation.Text = "OK" Then Exit Sub

        Call System.Environment.Exit(0)

    End Sub

    ''' <summary>
    ''' Runs the check before choosing focus, because the caption that decides focus is set by
    ''' ChangeMSG.
    ''' </summary>
    Private Sub frmSetSecurity_Newdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Activate() ' フォームをアクティブにする

        CheckMSG(True)

        If btnOperation.Text = "Start" OrElse btnOperation.Text = "OK" Then
            btnOperation.Focus()
        Else
            btnOpenLicenseFile.Focus()
        End If

    End Sub

    Private Sub CheckMSG(blnMSG As Boolean)
        SEC.CheckSecurityDate()
        Call ChangeMSG(blnMSG)
    End Sub

    ''' <summary>
    ''' Re-runs the date check on each tick so the status and countdown labels stay current while
    ''' the form is open.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        CheckMSG(False)
    End Sub

    ''' <summary>
    ''' Copies the NodeID as fetched at the last refresh, not a freshly queried one.
    ''' </summary>
    Private Sub btnNodeID_Click(sender As Object, e As EventArgs) Handles btnNodeID.Click
        Clipboard.SetDataObject(lblNodeID.Text)
        MessageBox.Show("NodeID copied.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub btnDeactivation_Click(sender As Object, e As EventArgs) Handles btnDeactivation.Click
        '確認メッセージを表示する
        Dim result As DialogResult = MessageBox.Show("Do you want to deactivate your current license?", My.Application.Info.Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)

        ' Deactivate runs only after OK and a successful CheckPassword. ChangeMSG isn't called
        ' here, so the labels change only at a later refresh.
        If result = DialogResult.OK Then
            'Deactivation 処理
            If SEC.CheckPassword(SEC.AppIcon) Then SEC.Deactivate()
        End If

    End Sub

End Class
