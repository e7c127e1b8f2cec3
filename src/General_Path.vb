''' <summary>
''' Path helpers: a relative path between two locations, and the per-user local application data
''' folder.
''' </summary>
Public Module General_Path
    ''' <summary>
    ''' パスの相対パスを求める
    ''' </summary>
    ''' <param name="BasePath">比較対象のパス</param>
    ''' <param name="TargetPath">比較するパス</param>
    ''' <returns>相対パス</returns>
    Public Function GetRelativePath(BasePath As String, TargetPath As String) As String
        ' The appended backslash makes the base count as a folder, so C:\a and C:\a\b\c.txt give
        ' b/c.txt, with forward slashes.
        Dim uriBasedir As New Uri(BasePath & "\")
        Dim uriResults As New Uri(TargetPath)
        Return uriBasedir.MakeRelativeUri(uriResults).ToString
    End Function

    ''' <summary>
    ''' ローカルアプリケーションデータフォルダへのパス取得
    ''' </summary>
    ''' <returns>パス</returns>
    Public Function GetPath_LocalApplicationData() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    End Function
End Module
