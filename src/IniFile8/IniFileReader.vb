' Reads one value from an INI file, rescanning the file from the top on every lookup. GetValue
' skips blank and semicolon lines and waits for the requested section header. It then returns the
' text after the first equals sign of the first line whose key matches exactly. Lookup ends with
' Nothing at the next section header or at end of file.
Namespace IniFile8
    ''' <summary>
    ''' INI檔案の読み込み
    ''' </summary>
    Public Class IniFileReader
        Inherits IniFileBase

        ''' <summary>
        ''' INIファイル名
        ''' </summary>
        Private _fileName As String

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="fileName">INIファイル名</param>
        Public Sub New(fileName As String)
            Me._fileName = fileName
        End Sub

        ''' <summary>
        ''' 値を取得する
        ''' </summary>
        ''' <param name="section">セクション名</param>
        ''' <param name="key">キー名</param>
        ''' <returns>値</returns>
        Protected Overrides Function GetValue(section As String, key As String) As String
            Dim line As String
            Dim valueFlag As Boolean = False
            Dim length As Integer
            Dim pos As Integer
            Dim value As String

            'ファイルを開く
            Using sr As New System.IO.StreamReader(Me._fileName)

                ' InlineAssignHelper stores the line and returns it, so one condition both reads
                ' and detects end of file.
                Do While (InlineAssignHelper(line, sr.ReadLine())) IsNot Nothing
                    If line = "" OrElse (line.Chars(0) = ";"c) Then
                        Continue Do
                    End If

                    length = line.Length

                    If valueFlag Then
                        '指定セクション中
                        '＝位置を調べる
                        pos = line.IndexOf("="c)
                        '=の左辺をキーとして検査する
                        If pos > 0 AndAlso key = line.Substring(0, pos) Then
                            value = line.Substring(pos + 1, length - pos - 1)
                            Exit Do
                        End If
                        'キーが一致せず[が見つかった場合は終了
                        If length > 2 AndAlso (
                               line.Chars(0) = "["c AndAlso
                               line.Chars(length - 1) = "]"c) Then
                            ' Only the first matching section is searched; a later section with
                            ' the same name is never reached.
                            value = Nothing
                            Exit Do
                        End If
                    Else
                        ' A header needs at least one character between the brackets, so [] never
                        ' matches.
                        If length > 2 AndAlso (
                               line.Chars(0) = "["c AndAlso
                               line.Chars(length - 1) = "]"c AndAlso
                               section = line.Substring(1, length - 2)) Then
                            valueFlag = True
                        End If
                    End If

                Loop
            End Using

            Return value
        End Function

        Private Shared Function InlineAssignHelper(Of T)(ByRef target As T,
                                                         ByVal value As T) As T
            target = value
            Return value
        End Function
    End Class
End Namespace
