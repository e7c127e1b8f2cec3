''' <summary>
''' ドキュメントのテキストのクラス
''' </summary>
Public Class MSP_Text
    ''' <summary>
    ''' データファイルの拡張子
    ''' </summary>
    Public Const ExtText As String = "text"

    ''' <summary>
    ''' データテーブルのテーブル名
    ''' </summary>
    Public Const tblText As String = "Text"

    ''' <summary>
    ''' データテーブルの列名
    ''' </summary>
    Public Const clmText_ID As String = "Text_ID"
    ''' <summary>
    ''' The position and size columns are in millimetres per the schema comments, unlike the pixel
    ''' columns of the Shape table.
    ''' </summary>
    Public Const clmText_String As String = "Text_String"
    Public Const clmText_X As String = "Text_X"
    Public Const clmText_Y As String = "Text_Y"
    Public Const clmText_Width As String = "Text_Width"
    Public Const clmText_Height As String = "Text_Height"
    Public Const clmText_Rotation As String = "Text_Rotation"
    Public Const clmText_ZOrder As String = "Text_ZOrder"
    Public Const clmText_StringFormat As String = "Text_StringFormat"
    Public Const clmText_FontName As String = "Text_FontName"
    Public Const clmText_FontSize As String = "Text_FontSize"
    Public Const clmText_IsBold As String = "Text_FontIsBold"
    Public Const clmText_IsItalic As String = "Text_FontIsIsItalic"
    Public Const clmText_Color As String = "Text_Color"

    ''' <summary>
    ''' Holds every text row; shape rows refer to these rows by Text_ID.
    ''' </summary>
    Public DT_Text As DataTable

    Public Sub New()
        Call CreateTable()
    End Sub

    ''' <summary>
    ''' データテーブルを初期化する
    ''' </summary>
    Public Sub Initialize()
        ' Replaces the table with an empty one of the same schema; a reference taken earlier still
        ' points at the disposed table.
        DT_Text.Dispose()
        DT_Text = Nothing
        CreateTable()
    End Sub

    ''' <summary>
    ''' データテーブルを作成する
    ''' </summary>
    Public Sub CreateTable()
        DT_Text = New DataTable(tblText)
        Call SetDC(DT_Text)
    End Sub

    ''' <summary>
    ''' データテーブルに列を定義する
    ''' </summary>
    ''' <param name="DT">列の定義を行うデータテーブル</param>
    Public Sub SetDC(ByRef DT As DataTable)
        Dim dc As DataColumn
        Dim PK(0) As DataColumn

        'ID
        dc = New DataColumn(clmText_ID, GetType(String))

        ' Text_ID is the primary key, so Rows.Find in RemoveText, CopyText and GetDR looks rows up
        ' by it.
        DT.Columns.Add(dc)
        PK(0) = dc

        DT.PrimaryKey = PK

        dc = New DataColumn(clmText_String, GetType(String))
        ' Defaults let AddDR set only the ID: the string starts empty and position, size and
        ' rotation start at 0.
        dc.DefaultValue = ""

        DT.Columns.Add(dc)

        '開始X座標[mm]
        dc = New DataColumn(clmText_X, GetType(Single))
        dc.DefaultValue = 0
        DT.Columns.Add(dc)

        '開始Y座標[mm]
        dc = New DataColumn(clmText_Y, GetType(Single))
        dc.DefaultValue = 0
        DT.Columns.Add(dc)

        'WIDTH[mm]
        dc = New DataColumn(clmText_Width, GetType(Single))
        dc.DefaultValue = 0
        DT.Columns.Add(dc)

        'HEIGHT[mm]
        dc = New DataColumn(clmText_Height, GetType(Single))
        dc.DefaultValue = 0
        DT.Columns.Add(dc)

        'ローテーション
        dc = New DataColumn(clmText_Rotation, GetType(Single))
        dc.DefaultValue = 0
        DT.Columns.Add(dc)

        'Z順序
        dc = New DataColumn(clmText_ZOrder, GetType(Integer))
        ' Z order has no default, so a row from AddDR holds DBNull here until something sets it.
        DT.Columns.Add(dc)

        '書式
        dc = New DataColumn(clmText_StringFormat, GetType(Drawing.StringFormat))
        ' By default the text is centred both horizontally and vertically in its box.
        Dim temp As New StringFormat
        '文字位置をデフォルトで中央にする
        temp.Alignment = StringAlignment.Center
        temp.LineAlignment = StringAlignment.Center

        dc.DefaultValue = temp
        DT.Columns.Add(dc)

        '書体
        dc = New DataColumn(clmText_FontName, GetType(String))
        ' The font name default is read from the main form when the table is created, so
        ' StartUp.FrmMain has to exist by then, and later changes to the form's font do not alter
        ' it.
        dc.DefaultValue = StartUp.FrmMain.Font.Name
        DT.Columns.Add(dc)

        'フォントサイズ[ポイント]
        dc = New DataColumn(clmText_FontSize, GetType(Single))
        dc.DefaultValue = 9
        DT.Columns.Add(dc)

        '太字
        dc = New DataColumn(clmText_IsBold, GetType(Boolean))
        dc.DefaultValue = False
        DT.Columns.Add(dc)

        '斜体
        dc = New DataColumn(clmText_IsItalic, GetType(Boolean))
        dc.DefaultValue = False
        DT.Columns.Add(dc)

        '文字色
        dc = New DataColumn(clmText_Color, GetType(String))
        dc.DefaultValue = "#FF000000"
        DT.Columns.Add(dc)

    End Sub

    ''' <summary>
    ''' データ行を追加する
    ''' </summary>
    Public Function AddDR() As DataRow
        Dim DR_Text As DataRow = DT_Text.NewRow

        ' Only the ID is set and every other column takes its default from SetDC. The row is added
        ' at once and returned so the caller can read its ID.
        DR_Text(clmText_ID) = "TXT_" & General.GetID()

        DT_Text.Rows.Add(DR_Text)

        Return DR_Text
    End Function

    ''' <summary>
    ''' データ行を削除する
    ''' </summary>
    Public Sub RemoveText(ByVal textID As String)
        '対応するデータ行を取得する
        RemoveText(DT_Text.Rows.Find(textID))
    End Sub

    ''' <summary>
    ''' データ行を削除する
    ''' </summary>
    Public Sub RemoveText(ByVal DR_Text As DataRow)
        ' The string overload passes the result of Find here, so an unknown ID arrives as Nothing
        ' and nothing is removed.
        If IsNothing(DR_Text) = False Then
            DT_Text.Rows.Remove(DR_Text)
        End If
    End Sub

    ''' <summary>
    ''' テキストのコピーを作成する
    ''' </summary>
    Public Function CopyText(ByVal TextID As String) As DataRow
        Dim DR_Text As DataRow = DT_Text.Rows.Find(TextID)
        Dim DR_TextNew As DataRow = Nothing
        ' Returns Nothing when the ID is not found; otherwise every value is copied and only the
        ' ID is replaced before the row is added.
        If IsNothing(DR_Text) = False Then
            'データ行の作成
            DR_TextNew = DT_Text.NewRow
            DR_TextNew.ItemArray = DR_Text.ItemArray

            '一意のIDを取得
            DR_TextNew(clmText_ID) = "TXT_" & General.GetID()

            DT_Text.Rows.Add(DR_TextNew)
        End If

        Return DR_TextNew
    End Function

    ''' <summary>
    ''' IDからデータ行を取得する
    ''' </summary>
    ''' <param name="ID">ID</param>
    ''' <returns>データ行</returns>
    Public Function GetDR(ByVal ID As String) As DataRow
        ' Returns Nothing when no row has this ID.
        Return DT_Text.Rows.Find(ID)
    End Function
End Class
