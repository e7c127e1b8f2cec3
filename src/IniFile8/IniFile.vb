Namespace IniFile8
    ''' <summary>
    ''' INIファイルの読み込みの基底
    ''' </summary>
    Public MustInherit Class IniFileBase

        ''' <summary>
        ''' 値を取得する（見つからない場合はNothing）
        ''' </summary>
        Protected MustOverride Function GetValue(section As String, key As String) As String

        ''' <summary>
        ''' 文字列を読み込む
        ''' </summary>
        ''' <param name="section">セクション名</param>
        ''' <param name="key">キー名</param>
        ''' <param name="defaultValue">見つからない場合の値</param>
        Public Function ReadString(section As String, key As String, defaultValue As String) As String
            ' GetValue returns Nothing only when the key is absent, and only then is the default
            ' used. A value stored as an empty string is returned as it is.
            Dim value As String = GetValue(section, key)
            If value Is Nothing Then Return defaultValue
            Return value
        End Function
    End Class

    ''' <summary>
    ''' INIファイルの読み書き
    ''' </summary>
    Public Class IniFile
        Inherits IniFileBase

        ''' <summary>
        ''' INIファイル名
        ''' </summary>
        Private _fileName As String

        Public Sub New(fileName As String)
            Me._fileName = fileName
        End Sub

        Protected Overrides Function GetValue(section As String, key As String) As String
            ' If the file does not exist yet, Nothing is returned and IniFileReader is never
            ' created, so ReadString falls back to the caller's default.
            If Not System.IO.File.Exists(Me._fileName) Then Return Nothing
            ' A new reader is built for each lookup, so every read sees the file as it is on disk
            ' now, including what WriteString has just written. Passing Nothing as the default
            ' keeps "absent" apart from a real value.
            Return New IniFileReader(Me._fileName).ReadString(section, key, Nothing)
        End Function

        ''' <summary>
        ''' 文字列を書き込む（ファイル・セクションがなければ作成し、既存のキーは置き換える）
        ''' </summary>
        Public Sub WriteString(section As String, key As String, value As String)
            ' The whole file is held as a list of lines and written back in full. A missing file
            ' starts as an empty list.
            Dim lines As New List(Of String)
            If System.IO.File.Exists(Me._fileName) Then lines.AddRange(System.IO.File.ReadAllLines(Me._fileName))

            ' insertAt stays -1 until the header of the target section is found. After that it
            ' points just past the section's last non-blank line, which is where a new key is
            ' inserted.
            Dim insertAt As Integer = -1
            For i As Integer = 0 To lines.Count - 1
                Dim line As String = lines(i)
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    ' A header that follows the target section ends the scan, so a key with the
                    ' same name in a later section is never replaced. Headers are compared
                    ' exactly, with no trimming and no case folding.
                    If insertAt >= 0 Then Exit For
                    If line = "[" & section & "]" Then insertAt = i + 1
                ElseIf insertAt >= 0 Then
                    ' Only the key followed by "=" has to match at the start of the line, so the
                    ' old value may itself contain "=". With key SID, the line "SID=a=b" is
                    ' replaced whole by "SID=x=y".
                    If line.StartsWith(key & "=") Then
                        lines(i) = key & "=" & value
                        System.IO.File.WriteAllLines(Me._fileName, lines)
                        Return
                    End If
                    ' Blank lines do not move insertAt, so a new key lands after the section's
                    ' last entry and not after any trailing blank lines.
                    If line <> "" Then insertAt = i + 1
                End If
            Next

            ' The section was not found, so its header is appended at the end of the file and the
            ' key goes directly below it.
            If insertAt < 0 Then
                lines.Add("[" & section & "]")
                insertAt = lines.Count
            End If
            lines.Insert(insertAt, key & "=" & value)
            ' The parent folder of the full path is created first, so the first write into a
            ' folder that does not exist yet succeeds. If the folder already exists, nothing
            ' changes.
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Me._fileName)))
            System.IO.File.WriteAllLines(Me._fileName, lines)
        End Sub
    End Class
End Namespace
