''' <summary>
''' ドキュメントのテキストのスタイルのクラス
''' </summary>
Public Class MSP_TextStyle
    ''' <summary>
    ''' データファイルの拡張子
    ''' </summary>
    Public Const ExtTextStyle As String = "tstyl"

    ''' <summary>
    ''' データテーブルのテーブル名
    ''' </summary>
    Public Const tblTextStyle As String = "TextStyle"

    ''' <summary>
    ''' データテーブルの列名
    ''' </summary>
    Public Const clmID As String = "ID"
    Public Const clmFontName As String = "FontName"
    Public Const clmSize As String = "Size"
    Public Const clmIsBold As String = "IsBold"
    Public Const clmIsItalic As String = "IsItalic"
    Public Const clmColor As String = "Color"

    Public DT_TextStyle As DataTable

    Public Sub New()
        ' The table is created with a name but no columns; SetDC has to be applied to it before
        ' rows can be added or found by ID.
        DT_TextStyle = New DataTable(tblTextStyle)
    End Sub

    ''' <summary>
    ''' データテーブルに列を定義する
    ''' </summary>
    ''' <param name="DT">列の定義を行うデータテーブル</param>
    Public Sub SetDC(ByRef DT As DataTable)
        Dim dc As DataColumn
        Dim PK(0) As DataColumn

        dc = New DataColumn(clmID, GetType(String))
        PK(0) = dc

        ' The column is added before PrimaryKey is set, because the key must refer to a column
        ' already in the table.
        DT.Columns.Add(dc)

        DT.PrimaryKey = PK

        dc = New DataColumn(clmFontName, GetType(String))
        ' None of these columns has a default, so unset values stay DBNull.
        DT.Columns.Add(dc)

        dc = New DataColumn(clmSize, GetType(Single))
        DT.Columns.Add(dc)

        dc = New DataColumn(clmIsBold, GetType(Boolean))
        DT.Columns.Add(dc)

        dc = New DataColumn(clmIsItalic, GetType(Boolean))
        DT.Columns.Add(dc)

        dc = New DataColumn(clmColor, GetType(String))
        DT.Columns.Add(dc)
    End Sub
End Class
