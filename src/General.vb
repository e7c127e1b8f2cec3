' Standalone helpers with no shared state: file-name checks and cleaning, directory creation,
' angle normalisation, a CSV reader and writer, gzip decompression into files or memory, assembly
' metadata lookups, Shift_JIS character classification and byte-wise string slicing, hashing,
' random numbers and point rotation. The CSV pieces fit together: SaveCSV escapes every header and
' cell through ConvCSVFormat, and GetCSVHeader reads the first record back through SplitCSV.
' SaveCSV, GetResourceStreamReader and GetCharType all take their text encoding from
' General_TextEncoding.GetEncoding. Several helpers handle failure by showing a message box and
' returning Nothing, an empty array or no output rather than throwing, so callers must check what
' they get back.
Imports System.Reflection
Imports System.Text

Public Module General
    ''' <summary>
    ''' Win32 import used by FileOpenWithExtension to bring the started program's window to the
    ''' front.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32.dll" Alias "SetForegroundWindow" (ByVal hWnd As Integer) As Integer

    Public Function GetID() As String
        ' The current tick count, in 100-nanosecond units, written as uppercase hexadecimal; a
        ' tick value of 255, for instance, would give "FF".
        GetID = Convert.ToString(Now.Ticks, 16).ToUpper
        ' Pausing one millisecond after each call spaces back-to-back calls apart in time, so they
        ' are less likely to read the same tick value.
        Threading.Thread.Sleep(1)
    End Function

    ''' <summary>
    ''' ファイル名に使えない文字を検査する
    ''' </summary>
    ''' <param name="FileName">ファイル名</param>
    ''' <param name="InvalidString">使えない文字列</param>
    ''' <returns>使えるならTrue</returns>
    Public Function CheckInvalidFileNameChars(FileName As String, ByRef InvalidString As String) As Boolean
        Dim invalidChars As Char() = System.IO.Path.GetInvalidFileNameChars()
        Dim blnIsOK As Boolean = True

        ' Checks the name against the platform's invalid file-name list and stops at the first
        ' hit; an empty name passes.
        For i As Integer = 0 To FileName.Length - 1
            If Array.IndexOf(invalidChars, FileName.Chars(i)) > -1 Then
                blnIsOK = False
                Exit For
            End If
        Next

        ' InvalidString receives this fixed list for display whether or not the name passed; it is
        ' not built from invalidChars.
        InvalidString = """<>|:*?\/"
        Return blnIsOK
    End Function

    ''' <summary>
    ''' ファイル名に使ってはいけない文字列かどうかを検査する
    ''' </summary>
    ''' <param name="FileName">ファイル名</param>
    ''' <returns>使えるならTrue</returns>
    Public Function CheckString_FileName(FileName As String) As Boolean
        Dim blnDo As Boolean = True

        ' InStr returns 0 when the character is absent, which converts to False, and a positive
        ' position otherwise. Only these nine characters are checked, not the control characters
        ' in the platform list.
        If InStr(FileName, "\") Then blnDo = False
        If InStr(FileName, "/") Then blnDo = False
        If InStr(FileName, ":") Then blnDo = False
        If InStr(FileName, "*") Then blnDo = False
        If InStr(FileName, "?") Then blnDo = False
        If InStr(FileName, """") Then blnDo = False
        If InStr(FileName, "<") Then blnDo = False
        If InStr(FileName, ">") Then blnDo = False
        If InStr(FileName, "|") Then blnDo = False

        Return blnDo
    End Function

    ''' <summary>
    ''' ファイル名に使ってはいけない文字列を置き換える
    ''' </summary>
    ''' <param name="FileName">ファイル名</param>
    ''' <param name="ReplaceString">置き換える文字列</param>
    ''' <returns>置き換え後の文字列</returns>
    Public Function ReplaceString_FileName(FileName As String, ReplaceString As String) As String

        Dim strFileName As String

        ' Each of the nine characters is replaced in turn, so "a:b?c" with "_" becomes "a_b_c"; an
        ' empty ReplaceString simply deletes them.
        strFileName = Replace(FileName, "\", ReplaceString)
        strFileName = Replace(strFileName, "/", ReplaceString)
        strFileName = Replace(strFileName, ":", ReplaceString)
        strFileName = Replace(strFileName, "*", ReplaceString)
        strFileName = Replace(strFileName, "?", ReplaceString)
        strFileName = Replace(strFileName, """", ReplaceString)
        strFileName = Replace(strFileName, "<", ReplaceString)
        strFileName = Replace(strFileName, ">", ReplaceString)
        strFileName = Replace(strFileName, "|", ReplaceString)

        Return strFileName

    End Function



    ''' <summary>
    ''' ディレクトリの有無を確認し，生成する
    ''' </summary>
    ''' <param name="DirectoryPath">確認対象のパス</param>
    ''' <param name="blnMakeDirectory">Trueのとき，存在しないディレクトリを生成する</param>
    ''' <returns>生成前にディレクトリがあったらTrueを，なければFalseを返す</returns>
    Public Function CheckDirectory(DirectoryPath As String, blnMakeDirectory As Boolean) As Boolean
        Dim blnExist As Boolean

        blnExist = System.IO.Directory.Exists(DirectoryPath)

        If blnExist = False Then
            If blnMakeDirectory = True Then
                ' CreateDirectory also creates any missing parent folders along the path.
                System.IO.Directory.CreateDirectory(DirectoryPath)
                ' After a successful creation the result is True as well, so False comes back only
                ' when the directory is missing and creation was not requested.
                blnExist = True
            End If
        End If

        Return blnExist

    End Function

    ''' <summary>
    ''' 180度までに収まった値を求める
    ''' </summary>
    ''' <param name="BaseDeg">比較したい角度</param>
    ''' <param name="TargetDeg">角度</param>
    ''' <returns>変換後の値</returns>
    Function GetDegreeIn180(BaseDeg As Double, TargetDeg As Double) As Double

        Dim dblBaseDeg As Double
        Dim dblReturnDeg As Double

        ' A negative base is moved into 0 to 360, so -30 becomes 330; a base of 360 or more is
        ' left unchanged.
        If BaseDeg Mod 360 < 0 Then
            dblBaseDeg = BaseDeg Mod 360 + 360
        Else
            dblBaseDeg = BaseDeg
        End If

        dblReturnDeg = TargetDeg

        ' If the target is more than 180 degrees from the base, it is shifted one full turn
        ' towards the base. Base -30 (330) with target 10 gives 370; base 10 with target 350 gives
        ' -10.
        If dblBaseDeg >= 180 Then
            If Math.Abs(dblBaseDeg - TargetDeg) > 180 Then dblReturnDeg += 360
        Else
            If Math.Abs(dblBaseDeg - TargetDeg) > 180 Then dblReturnDeg -= 360
        End If

        Return dblReturnDeg

    End Function

    ''' <summary>
    ''' 0度以上360度未満に収める
    ''' </summary>
    ''' <param name="Deg">角度</param>
    ''' <returns>変換後の値</returns>
    Function GetDegree0_360(Deg As Double) As Double

        ' VB's Mod on Double keeps the dividend's sign, so -30 Mod 360 is -30, and adding 360
        ' gives 330; 725 Mod 360 gives 5.
        If Deg Mod 360 < 0 Then
            GetDegree0_360 = Deg Mod 360 + 360
        Else
            GetDegree0_360 = Deg Mod 360
        End If

    End Function

    ''' <summary>
    ''' CSVの1行を分割する
    ''' </summary>
    ''' <param name="sr">StreamReader</param>
    ''' <returns>配列 失敗したら要素数0の配列が返る</returns>
    ''' <remarks>
    ''' https://teratail.com/questions/234116
    ''' </remarks>
    Public Function SplitCSV(sr As IO.StreamReader) As String()

        ' An upper bound of -1 makes an empty array, which is what the caller gets at end of
        ' stream.
        Dim vaResult(-1) As String
        Dim strBuffer As String

        strBuffer = sr.ReadLine

        If IsNothing(strBuffer) = True Then
            Return vaResult
        End If

        Dim intQuot As Integer
        Dim intComma As Integer

        intQuot = strBuffer.IndexOf(Chr(34))

        ' Fast path: a line with no double quote is split on every comma.
        If intQuot = -1 Then
            vaResult = strBuffer.Split(",")
        Else

            Dim strBase = strBuffer
            intComma = strBase.IndexOf(",")

            ' Each pass removes one field and its comma from the front of strBase; whatever is
            ' left when no quote or comma remains becomes the last field.
            Do While intQuot >= 0 OrElse intComma > -1

                ' A field that starts with a quote runs until the quote count is even and a quote
                ' sits directly before a comma or the end of the text.
                If intQuot = 0 Then

                    Dim intI As Integer
                    Dim intJ As Integer

                    ' intI counts the quotes seen so far, starting with the opening one; the pair
                    ' "" inside a field adds two and keeps the count odd.
                    intI = 1
                    intJ = intQuot

                    Do While intI Mod 2 <> 0 OrElse intQuot <> intComma - 1

                        intJ = intJ + 1

                        ' Reaching the end of the buffer inside an open quote pulls in the next
                        ' physical line. The two lines are joined directly, without the line break
                        ' between them.
                        If strBase.Length <= intJ Then strBase &= sr.ReadLine

                        If strBase.Substring(intJ, 1) = Chr(34) Then
                            intI = intI + 1
                            intQuot = intJ
                        End If

                        If intComma < strBase.Length + 1 Then
                            ' With no further comma, the end of the buffer serves as the field
                            ' end. For "a,b",c the loop stops with the closing quote at index 4
                            ' and the comma at 5.
                            intComma = strBase.IndexOf(",", intJ)
                            If intComma = -1 Then intComma = strBase.Length
                        End If

                    Loop

                    ReDim Preserve vaResult(vaResult.Length)
                    ' Drops the opening and closing quotes: in the example this takes 3 characters
                    ' from index 1, giving a,b.
                    vaResult(vaResult.Length - 1) = strBase.Substring(1, intComma - 2)
                    ' Turns each escaped pair of quotes back into a single quote.
                    vaResult(vaResult.Length - 1) = Replace(vaResult(vaResult.Length - 1), Chr(34) & Chr(34), Chr(34))

                    ' The quoted field ended the record, so nothing is left to add after the loop.
                    If strBase.Length = intComma Then
                        strBase = ""
                        Return vaResult
                    Else
                        strBase = strBase.Substring(intComma + 1)
                    End If

                ElseIf intComma > -1 Then

                    ReDim Preserve vaResult(vaResult.Length)
                    ' Unquoted field: everything before the next comma, kept as-is.
                    vaResult(vaResult.Length - 1) = strBase.Substring(0, intComma)
                    strBase = strBase.Substring(intComma + 1)

                Else

                    Exit Do

                End If

                ' Positions are found again because strBase has just been shortened.
                intQuot = strBase.IndexOf(Chr(34))
                intComma = strBase.IndexOf(",")

            Loop

            ' Adds the remaining text as the last field, so a,"b",c yields three fields.
            ReDim Preserve vaResult(vaResult.Length)
            vaResult(vaResult.Length - 1) = strBase

        End If

        Return vaResult

    End Function

    ''' <summary>
    ''' CSVフォーマットへの変換
    ''' </summary>
    ''' <param name="BaseString">変換対象の文字列</param>
    ''' <returns>変換後の文字列</returns>
    Public Function ConvCSVFormat(BaseString As String) As String

        ' Wraps the value in quotes and doubles each inner quote when it contains one, so He said
        ' "hi" becomes "He said ""hi""".
        ConvCSVFormat = BaseString
        If InStr(ConvCSVFormat, Chr(34)) Then
            ConvCSVFormat = Chr(34) & Replace(ConvCSVFormat, Chr(34), Chr(34) & Chr(34)) & Chr(34)
        Else
            ' Chr(44) is a comma. A value with a comma but no quote is only wrapped, and any other
            ' value is returned unchanged.
            If InStr(ConvCSVFormat, Chr(44)) Then
                ConvCSVFormat = Chr(34) & ConvCSVFormat & Chr(34)
            End If
        End If

    End Function

    ''' <summary>
    ''' DataTableからCSVを保存
    ''' </summary>
    ''' <param name="FilePath">保存するファイル名（フルパス）</param>
    ''' <param name="DT">DataTable</param>
    ''' <param name="IsMSG">保存完了のメッセージボックスを出すか</param>
    Public Sub SaveCSV(FilePath As String, DT As DataTable, IsMSG As Boolean)

        Dim sw As IO.StreamWriter
        Dim strBuffer As String

        Try
            ' False overwrites any existing file. If opening fails, the error is shown and nothing
            ' is written.
            sw = New IO.StreamWriter(FilePath, False, General_TextEncoding.GetEncoding)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
            Exit Sub
        End Try

        ' The header row comes from the column names. The table needs at least one column, because
        ' column 0 is read without a check.
        strBuffer = ConvCSVFormat(DT.Columns(0).ColumnName)
        For i As Integer = 1 To DT.Columns.Count - 1
            strBuffer &= "," & ConvCSVFormat(DT.Columns(i).ColumnName)
        Next
        sw.WriteLine(strBuffer)

        For r As Integer = 0 To DT.Rows.Count - 1
            ' Each cell goes through ToString, so a DBNull cell is written as an empty field.
            strBuffer = ConvCSVFormat(DT.Rows(r).Item(0).ToString)
            For i As Integer = 1 To DT.Columns.Count - 1
                strBuffer &= "," & ConvCSVFormat(DT.Rows(r).Item(i).ToString)
            Next
            sw.WriteLine(strBuffer)
        Next

        sw.Close()

        If IsMSG = True Then MsgBox("Saved.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' CSVファイルのヘッダ読み込み CRLF以降は全てヘッダとして扱う
    ''' </summary>
    ''' <param name="FilePath">読み込み対象のCSV</param>
    ''' <returns>各項目名の文字列配列</returns>
    Public Function GetCSVHeader(FilePath As String) As String()
        Dim sb() As String = {}
        Dim sr As System.IO.StreamReader
        Try
            ' The reader uses its default encoding here, not General_TextEncoding. If opening
            ' fails, the error is shown and an empty array is returned.
            sr = New System.IO.StreamReader(FilePath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
            Return sb
        End Try
        ' Only the first record is read; a quoted header that spans lines is joined by SplitCSV.
        sb = General.SplitCSV(sr)
        sr.Close()

        Return sb
    End Function

    ''' <summary>
    ''' Decompresses the gzip file at FilePath into a new or overwritten file at SavePath.
    ''' </summary>
    Public Sub Save_Gzip(FilePath As String, SavePath As String)
        '圧縮ファイルを開く
        Dim gfs As New System.IO.FileStream(FilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        'GZipStreamを作成して解凍モードにする
        Dim gzfs As New System.IO.Compression.GZipStream(gfs, System.IO.Compression.CompressionMode.Decompress)

        '解凍したファイルにストリームするファイルを開く
        Dim outFS As New System.IO.FileStream(SavePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)

        Try
            'データはメモリを介してコピーされる
            Dim buffer As Byte() = New Byte(&H400) {}
            While True
                ' The array has an upper bound of &H400, so it holds 1025 bytes. A read of 0 marks
                ' the end of the decompressed data.
                Dim readSize As Integer = gzfs.Read(buffer, 0, buffer.Length)
                If readSize = 0 Then
                    Exit While
                End If

                outFS.Write(buffer, 0, readSize)
            End While
        Finally
            'すべてのStreamを閉じる
            outFS.Close()
            gfs.Close()
            gzfs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Decompresses FilePath into SavePath with the same chunked copy as Save_Gzip.
    ''' </summary>
    Public Sub Open_Gzip(FilePath As String, SavePath As String)
        Dim gfs As New System.IO.FileStream(FilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim gzfs As New System.IO.Compression.GZipStream(gfs, System.IO.Compression.CompressionMode.Decompress)
        Dim outFS As New System.IO.FileStream(SavePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        Try
            Dim buffer As Byte() = New Byte(&H400) {}
            While True
                Dim readSize As Integer = gzfs.Read(buffer, 0, buffer.Length)
                If readSize = 0 Then
                    Exit While
                End If

                outFS.Write(buffer, 0, readSize)
            End While
        Finally
            outFS.Close()
            gfs.Close()
            gzfs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Decompresses FilePath into SavePath and returns the output stream still open for writing;
    ''' the caller owns it and must close it.
    ''' </summary>
    Public Function GetFileStream_fromGzipFile(FilePath As String, SavePath As String) As System.IO.FileStream
        Dim gfs As New System.IO.FileStream(FilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read) '圧縮したファイル
        Dim gzfs As New System.IO.Compression.GZipStream(gfs, System.IO.Compression.CompressionMode.Decompress)
        Dim outFS As New System.IO.FileStream(SavePath, System.IO.FileMode.Create, System.IO.FileAccess.Write) '解凍したファイル

        Try
            gzfs.CopyTo(outFS)
        Catch
            outFS.Close()
            Throw
        Finally
            gfs.Close()
            gzfs.Close()
        End Try

        ' The returned stream is positioned at the end of the data just written.
        Return outFS
    End Function

    ''' <summary>
    ''' Reads the whole gzip stream into memory and closes the FileStream the caller passed in.
    ''' </summary>
    Public Function GetMemoryStream_fromGzipStream(gfs As IO.FileStream) As IO.MemoryStream
        Dim gzfs As New System.IO.Compression.GZipStream(gfs, System.IO.Compression.CompressionMode.Decompress)
        Dim outMS As New System.IO.MemoryStream()

        Try
            gzfs.CopyTo(outMS)
        Finally
            gfs.Close()
            gzfs.Close()
        End Try

        ' After CopyTo, Position sits at the end of the data, so a caller must seek back to 0
        ' before reading.
        Return outMS
    End Function

    ''' <summary>
    ''' ファイルストリームを取得
    ''' </summary>
    ''' <param name="FilePath">ファイルパス</param>
    ''' <returns>ファイルストリーム エラーのときはNothingが返る</returns>
    Public Function GetFileStream(FilePath As String) As System.IO.FileStream
        Dim fs As System.IO.FileStream
        Try
            ' FileShare.ReadWrite lets a file be read while another process has it open for
            ' writing. On failure the error is shown and Nothing is returned.
            fs = New System.IO.FileStream(FilePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
            Return Nothing
        End Try
        Return fs
    End Function

    ''' <summary>
    ''' バイト数を換算する
    ''' </summary>
    ''' <param name="BaseSize">バイト数</param>
    ''' <returns>文字列配列 {文字列表記, 単位}</returns>
    Public Function ConvByteSize(BaseSize As Long) As String()
        Dim vaUnit As String() = {"Byte", "KB", "MB", "GB", "TB", "PB", "EB", "ZB", "YB"}
        Dim dblBaseSize As Double
        Dim intCount As Integer

        dblBaseSize = BaseSize

        ' The loop divides by 1024 while the value is above 1024: 1536 gives 1.5 KB, while exactly
        ' 1024 stays 1024 Byte. A Long tops out near 8 EB, so the index stays within the unit
        ' list.
        Do While dblBaseSize > 1024
            dblBaseSize /= 1024
            intCount += 1
        Loop

        ' The Double is converted to a string here, with no rounding.
        Return {dblBaseSize, vaUnit(intCount)}

    End Function

    ''' <summary>
    ''' 埋め込んだリソースをStreamとして取得
    ''' </summary>
    ''' <param name="Assembly">アセンブリ</param>
    ''' <param name="ResourceDirName">リソースのあるフォルダ名</param>
    ''' <param name="ResourceName">リソース名</param>
    ''' <returns>リソースStream</returns>
    Public Function GetResourceStream(Assembly As System.Reflection.Assembly, ResourceDirName As String, ResourceName As String) As System.IO.Stream

        Dim strAssemblyName As String
        Dim strFullName As String

        strAssemblyName = Assembly.GetName.Name
        ' Manifest names use dots, so assembly MyApp with folder Res and file a.txt becomes
        ' MyApp.Res.a.txt; a backslash inside ResourceDirName becomes a dot as well.
        strFullName = (strAssemblyName & "\" & ResourceDirName & "\" & ResourceName).Replace("\", ".")
        Return Assembly.GetManifestResourceStream(strFullName)
    End Function

    ''' <summary>
    ''' リソース（ヘッダ情報）ストリームリーダーの取得
    ''' </summary>
    ''' <param name="ResourceName">リソース名</param>
    ''' <returns>StreamReader</returns>
    Public Function GetResourceStreamReader(ResourceName As String) As System.IO.StreamReader
        Dim PRJ As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' The resource prefix is the application title with spaces turned into underscores. A name
        ' with no matching resource yields a null stream, which the StreamReader constructor
        ' rejects.
        Dim strAssemblyName As String = My.Application.Info.Title.Replace(" ", "_")
        Return New System.IO.StreamReader(PRJ.GetManifestResourceStream(strAssemblyName & "." & ResourceName), General_TextEncoding.GetEncoding)
    End Function

    ''' <summary>
    ''' バージョン情報（アセンブリ）の取得
    ''' </summary>
    ''' <returns>バージョン4つの数値をピリオドでつなぐ</returns>
    Public Function GetVersion() As String
        With System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
            Return .Major & "." & .Minor & "." & .Build & "." & .Revision
        End With
    End Function

    ''' <summary>
    ''' アプリケーション名とバージョン情報の取得
    ''' </summary>
    ''' <param name="IsWithoutVersion">True = バージョン情報を取得しない</param>
    ''' <returns>アプリケーション名＋バージョン2ケタ</returns>
    Public Function GetTitle(IsWithoutVersion As Boolean) As String
        With System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
            ' With IsWithoutVersion False this appends a space and Major.Minor, e.g. Title 1.2.
            Return My.Application.Info.Title & IIf(IsWithoutVersion, "", " " & .Major & "." & .Minor)
        End With
    End Function

    ''' <summary>
    ''' アプリケーション名（拡張子を除く部分）の取得
    ''' </summary>
    ''' <returns>アプリケーション名</returns>
    Public Function GetEntryAssemblyName() As String
        Return System.Reflection.Assembly.GetEntryAssembly().GetName().Name
    End Function

    ''' <summary>
    ''' アセンブリのバージョンを取得
    ''' </summary>
    ''' <returns>バージョン4つの数値をピリオドでつなぐ</returns>
    Public Function GetAssemblyVersion() As String
        With System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
            Return .Major & "." & .Minor & "." & .Build & "." & .Revision
        End With
    End Function
    ''' <summary>
    ''' My.Applicationのバージョンを取得
    ''' </summary>
    ''' <returns>バージョン4つの数値をピリオドでつなぐ</returns>
    Public Function GetApplicationVersion() As String
        With My.Application.Info.Version
            Return .Major & "." & .Minor & "." & .Build & "." & .Revision
        End With
    End Function

    ''' <summary>
    ''' アセンブリのGUIDを取得
    ''' </summary>
    ''' <returns>GUID</returns>
    Public Function GetAssemblyGUID() As String
        ' Reads the GuidAttribute of the assembly holding this module. An assembly without that
        ' attribute makes .Value fail on Nothing.
        Return (CType(System.Attribute.GetCustomAttribute(
System.Reflection.Assembly.GetExecutingAssembly(),
GetType(System.Runtime.InteropServices.GuidAttribute)),
System.Runtime.InteropServices.GuidAttribute)).Value
    End Function
    ''' <summary>
    ''' エントリアセンブリのGUIDを取得する
    ''' </summary>
    ''' <returns>GUID</returns>
    Public Function GetApplicationGUID() As String
        ' Unlike GetAssemblyGUID, this reads the attribute from the program's entry assembly,
        ' which differs when this module is built into a library.
        Return Reflection.Assembly.GetEntryAssembly().GetCustomAttribute(Of Runtime.InteropServices.GuidAttribute)().Value
    End Function

    ''' <summary>
    ''' 文字種判定
    ''' </summary>
    ''' <param name="c">判定対象の文字</param>
    ''' <returns>文字種コード</returns>
    ''' <remarks>
    ''' 00:定義不明・判定不能の文字列
    ''' 01:半角スペース
    ''' 02:半角数字
    ''' 03:半角アルファベット大文字
    ''' 04:半角アルファベット小文字
    ''' 05:半角カナ 
    ''' 10:その他の全角文字
    ''' 11:全角スペース 
    ''' 12:全角数字 
    ''' 13:全角アルファベット大文字 
    ''' 14:全角アルファベット小文字 
    ''' 15:全角ひらがな 
    ''' 16:全角カタカナ（Shift_JIS 8340～8396）
    ''' 17:Shift_JIS 839F～879C
    ''' 18:Shift_JIS 8740～81BE
    ''' 19:Shift_JIS 8800～9FFF，E000～EFFF
    ''' </remarks>
    Public Function GetCharType(c As Char) As String
        ' The ranges below are Shift_JIS code values, so the codes mean what the table says only
        ' when this encoding produces Shift_JIS bytes.
        Dim bytTemp() As Byte = General_TextEncoding.GetEncoding.GetBytes(c)

        If bytTemp.Length = 1 Then

            Dim strMultibyte As String

            '(1) 半角文字の場合（ byte に変換したとき１バイト）

            strMultibyte = Convert.ToString(bytTemp(0), 16).PadLeft(2, "0").ToUpper

            'Shift_JISコードの表より
            Select Case strMultibyte
                ' Fixed-width uppercase hex strings compare in the same order as their numbers,
                ' which makes these string ranges work. Values below 20, the control codes, fall
                ' to "00".
                Case "20" To "FF"
                    Select Case strMultibyte
                        'スペースは1, 0～9を2，A～Zを3，a～zを4，仮名を5とする
                        Case "20"
                            Return "01"
                        Case "30" To "39"
                            Return "02"
                        Case "41" To "5A"
                            Return "03"
                        Case "61" To "7A"
                            Return "04"
                        ' Single bytes A6 to DF are half-width katakana in Shift_JIS; 'A' (41)
                        ' instead gives "03".
                        Case "A6" To "DF"
                            Return "05"
                        Case Else
                            Return "00"
                    End Select
                Case Else
                    'Shift_JISに存在しない文字を弾く
                    Return "00"
            End Select

        Else

            '(2)全角文字の場合（byte に変換したとき２バイト）
            '1バイト目と2バイト目を16進数2ケタに変換
            Dim strByte1 As String
            Dim strByte2 As String
            Dim strMulti As String

            ' Each byte is padded to two uppercase hex digits, so bytes 82 and A0 form "82A0",
            ' which is hiragana and gives "15".
            strByte1 = Convert.ToString(bytTemp(0), 16).PadLeft(2, "0").ToUpper
            strByte2 = Convert.ToString(bytTemp(1), 16).PadLeft(2, "0").ToUpper
            strMulti = strByte1 & strByte2

            ' Cases are tried in order and the first matching range wins.
            Select Case strMulti
                Case "8140" To "833F"
                    Select Case strByte1 & strByte2
                        Case "8140"
                            Return "11"
                        Case "824F" To "8258"
                            Return "12"
                        Case "8260" To "8279"
                            Return "13"
                        Case "8281" To "829A"
                            Return "14"
                        Case "829F" To "82F1"
                            Return "15"
                        Case Else
                            Return "10"
                    End Select
                Case "8340" To "8396"
                    ' The Integer 16 is converted to the string "16" on return, like the other
                    ' numeric returns below.
                    Return 16
                Case "839F" To "879C"
                    Return 17
                Case "8740" To "81BE"
                    Return 18
                Case "8800" To "9FFF"
                    Return 19
                Case "E000" To "EFFF"
                    Return 19
                Case Else
                    Return "10"
            End Select
        End If

    End Function

    ''' <summary>
    ''' ファイルに関連づけられたアイコンを取得する
    ''' </summary>
    ''' <param name="FilePath">ファイルパス</param>
    ''' <returns>アイコン（対象のファイルが存在しない場合Nothing）</returns>
    Public Function GetIcon(FilePath As String) As System.Drawing.Icon
        Dim bmp As System.Drawing.Icon = Nothing
        ' Directories and paths that do not exist give Nothing rather than an error.
        If System.IO.Directory.Exists(FilePath) = False AndAlso System.IO.File.Exists(FilePath) = True Then
            bmp = System.Drawing.Icon.ExtractAssociatedIcon(FilePath)
        End If
        Return bmp
    End Function

    ''' <summary>
    ''' 拡張子に関連づけられたアプリケーションでファイルを開く
    ''' </summary>
    ''' <param name="FilePath">ファイルパス（ファイル名を含む）</param>
    Public Sub FileOpenWithExtension(FilePath As String)
        Dim psi As New ProcessStartInfo(FilePath)
        psi.WindowStyle = ProcessWindowStyle.Normal
        Try
            ' Any failure to start the file is shown in a message box instead of being thrown,
            ' including the case where no Process object comes back.
            SetForegroundWindow(Diagnostics.Process.Start(psi).MainWindowHandle)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' ハッシュ値を算出する（SHA256）
    ''' </summary>
    ''' <param name="byteValue">ハッシュ値を算出する値</param>
    ''' <returns>ハッシュ値</returns>
    Public Function HashValue_SH256(byteValue() As Byte) As String
        '比較対象のハッシュ値（SHA256）を生成する
        Dim SH256 = New System.Security.Cryptography.SHA256Managed()
        Dim bytHash() As Byte = SH256.ComputeHash(byteValue)


        Dim result As New System.Text.StringBuilder
        For i As Integer = 0 To bytHash.Length - 1
            ' Each hash byte becomes two uppercase hex digits, giving a 64-character string.
            result.AppendFormat("{0:X2}", bytHash(i))
        Next

        Return result.ToString()
    End Function

    ''' <summary>
    ''' &amp; is replaced first so that the &amp; in entities added later is not escaped again;
    ''' a&lt;b&amp;c becomes a&amp;lt;b&amp;amp;c.
    ''' </summary>
    Public Function ReplaceForXML_Escapestring(ByVal Str As String)
        '定義されている特殊文字を変換します。
        Return Str.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' 乱数を生成する
    ''' </summary>
    ''' <returns>Int32の範囲の乱数</returns>
    Public Function GetRandomValue() As Integer
        Dim RNG As New System.Security.Cryptography.RNGCryptoServiceProvider
        Dim BytValue(3) As Byte

        RNG.GetBytes(BytValue)
        ' Four random bytes are read as one Int32, so negative values are as likely as positive
        ' ones.
        Return BitConverter.ToInt32(BytValue, 0)
    End Function

    ''' <summary>
    ''' ビルド時に使用されていた .NET のバージョンを取得する
    ''' </summary>
    ''' <returns>.NET Runtime Version</returns>
    Public Function GetFrameworkVersion_BuildTime() As String
        ' Runtime version recorded in the assembly's metadata at build time.
        Return System.Reflection.Assembly.GetExecutingAssembly().ImageRuntimeVersion
    End Function
    ''' <summary>
    ''' 実行時の.NET環境に対応する.NET バージョンを取得する
    ''' </summary>
    ''' <returns>.NET version</returns>
    Public Function GetFrameworkVersion_Runtime() As String
        ' Version of the runtime the process is actually running on.
        Return System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion()
    End Function

    ''' <summary>
    ''' 任意の座標を任意の座標を中心に回転させる
    ''' </summary>
    ''' <param name="point">回転するポイント座標</param>
    ''' <param name="center">回転の中心座標</param>
    ''' <param name="deg">回転する角度</param>
    ''' <returns>回転後のポイント座標</returns>
    Public Function RotatePoint(point As PointF, center As PointF, deg As Double) As PointF
        Dim rad As Double = deg * (Math.PI / 180)
        Dim x As Double = point.X - center.X
        Dim y As Double = point.Y - center.Y
        ' Standard rotation about the origin after shifting by center: (1,0) about (0,0) by 90
        ' gives about (0,1). With screen Y pointing down, positive angles turn clockwise on
        ' screen.
        Dim rx As Double = x * Math.Cos(rad) - y * Math.Sin(rad)
        Dim ry As Double = x * Math.Sin(rad) + y * Math.Cos(rad)
        Dim px As Double = rx + center.X
        Dim py As Double = ry + center.Y
        Return New PointF With {.X = CSng(px), .Y = CSng(py)}
    End Function

    ''' <summary>
    ''' Byte-based string helpers that count positions in Shift_JIS bytes, where a double-byte
    ''' character takes two positions.
    ''' </summary>
    Public Class VBStrings

        ''' <summary>
        ''' Visual Basic 互換性関数の指定された strFind の最後の出現位置をバイト単位で取得します。
        ''' </summary>
        ''' <param name="stTarget">検索される文字列</param>
        ''' <param name="strFind">検索する文字列</param>
        ''' <returns>一致する文字列の位置の 1 から始まるインデックスです。</returns>
        Public Shared Function InstrRevB(ByVal stTarget As String, ByVal strFind As String) As Integer
            Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")

            '文字列をバイト列に変換
            Dim bytTarget As Byte() = enc.GetBytes(stTarget)
            Dim bytFind As Byte() = enc.GetBytes(strFind)

            ' Tries each possible end byte from the last one backwards and compares the search
            ' bytes right to left. An empty target or an empty search string gives 0.
            For intStart = bytTarget.Length - 1 To 0 Step -1
                If (intStart >= bytFind.Length - 1) Then
                    For intCnt = bytFind.Length - 1 To 0 Step -1
                        If (bytTarget(intStart - ((bytFind.Length - 1) - intCnt)) <> bytFind(intCnt)) Then
                            Exit For
                        End If

                        If (intCnt = 0) Then
                            ' Converts the match start to a 1-based byte position: finding bc in
                            ' abcabc returns 5.
                            Return intStart - ((bytFind.Length - 1) - intCnt) + 1
                        End If
                    Next
                Else
                    ' Too few bytes remain before this position for a match, so the search ends
                    ' with 0.
                    Return 0
                End If
            Next
        End Function

        ''' <summary>
        ''' 文字列の左側から，指定したバイト数分の文字列を返します。
        ''' </summary>
        ''' <param name="stTarget">変換する文字列を含んでいる文字列型 (String)の式です。</param>
        ''' <param name="iByteSize">返す文字のバイト数を表す整数型 (Integer)の式です。</param>
        Public Shared Function LeftB(ByVal stTarget As String, ByVal iByteSize As Integer) As String
            Return MidB(stTarget, 1, iByteSize)
        End Function

        ''' <summary>
        ''' 文字列の任意の位置から、すべての文字を含むバイト数分の文字列を返します。
        ''' </summary>
        ''' <param name="stTarget">文字列の一部を返したい文字列を表す文字列型 (String)の式です。</param>
        ''' <param name="iStart">取り出したい文字列内の開始文字位置を表す整数型 (Integer)の式です。</param>
        Public Shared Function MidB(ByVal stTarget As String, ByVal iStart As Integer) As String
            Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")

            '文字列をバイト列に変換し，バイト数を取得
            Dim bytTarget As Byte() = enc.GetBytes(stTarget)

            ' iStart is a 1-based byte position, so MidB("abcde", 2) returns bcde.
            Return enc.GetString(bytTarget, iStart - 1, bytTarget.Length - iStart + 1)
        End Function

        ''' <summary>
        ''' 文字列の任意の位置から、指定したバイト数分の文字列を返します。
        ''' </summary>
        ''' <param name="stTarget">文字列の一部を返したい文字列を表す文字列型 (String)の式です。</param>
        ''' <param name="iStart">取り出したい文字列内の開始文字位置を表す整数型 (Integer)の式です。</param>
        ''' <param name="iByteSize">取り出すバイト数を表す整数型 (Integer)の式です。</param>
        Public Shared Function MidB(ByVal stTarget As String, ByVal iStart As Integer, ByVal iByteSize As Integer) As String
            Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")

            '文字列をバイト列に変換
            Dim bytTarget As Byte() = enc.GetBytes(stTarget)

            ' Takes exactly iByteSize bytes starting at the 1-based byte iStart; a range past the
            ' end throws.
            Return enc.GetString(bytTarget, iStart - 1, iByteSize)
        End Function

        ''' <summary>
        ''' 文字列の右側から，指定したバイト数分の文字列を返します。
        ''' </summary>
        ''' <param name="stTarget">変換する文字列を含んでいる文字列型 (String)の式です。</param>
        ''' <param name="iByteSize">返す文字のバイト数を表す整数型 (Integer)の式です。</param>
        Public Shared Function RightB(ByVal stTarget As String, ByVal iByteSize As Integer) As String
            Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")

            '文字列をバイト列に変換
            Dim bytTarget As Byte() = enc.GetBytes(stTarget)

            ' The last iByteSize bytes; a size larger than the byte length throws.
            Return enc.GetString(bytTarget, bytTarget.Length - iByteSize, iByteSize)
        End Function
    End Class

End Module
