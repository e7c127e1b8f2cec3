''' <summary>
''' ドキュメントの図形のクラス
''' </summary>
Public Class MSP_Shape

#Region "定数"
    ''' <summary>
    ''' データファイルの拡張子
    ''' </summary>
    Public Const ExtShape As String = "shp"
#End Region

#Region "列挙定数"
    ''' <summary>
    ''' データテーブルで使用する列挙定数
    ''' </summary>
    Public Enum ShapeType
        ''' <summary>
        ''' Kept in the Shape_Type column, which is typed as this enum; SetTextDatarow and
        ''' AddDatarow write the integer 0, which is the value of Rectangle.
        ''' </summary>
        Rectangle = 0
        Ellipse = 1
        HalfEllipseRectangle = 2
        RoundedRectangle = 3
    End Enum
#End Region

#Region "データテーブルで使用する定数"
    ''' <summary>
    ''' データテーブルのテーブル名
    ''' </summary>
    Public Const tblShape As String = "Shape"

    ''' <summary>
    ''' データテーブルの列名
    ''' </summary>
    Public Const clmShape_ID As String = "Shape_ID"
    ''' <summary>
    ''' These names are the keys every DR(...) access in this file uses, so changing a value changes
    ''' which column all those reads and writes reach.
    ''' </summary>
    Public Const clmShape_Type As String = "Shape_Type"
    Public Const clmShape_X As String = "Shape_X"
    Public Const clmShape_Y As String = "Shape_Y"
    Public Const clmShape_Width As String = "Shape_Width"
    Public Const clmShape_Height As String = "Shape_Height"
    ''' <summary>
    ''' The _mm columns hold sizes that SetShape derives from the pixel Width and Height columns.
    ''' </summary>
    Public Const clmShape_W_mm As String = "Shape_W_mm"
    Public Const clmShape_H_mm As String = "Shape_H_mm"
    Public Const clmShape_Rotation As String = "Shape_Rotation"
    Public Const clmShape_ZOrder As String = "Shape_ZOrder"
    Public Const clmShape_BackgroundColor As String = "Shape_BackgroundColor"
    Public Const clmShape_BorderWidth As String = "Shape_BorderWidth"
    Public Const clmShape_BorderColor As String = "Shape_BorderColor"
    ''' <summary>
    ''' Links a shape to its row in the Text table by that row's ID; AddShape, CopyShape and
    ''' RemoveShape create, duplicate and delete the two rows together.
    ''' </summary>
    Public Const clmShape_TextID As String = "Shape_TextID"
#End Region

    ''' <summary>
    ''' Replaced wholesale by Initialize, so a reference taken before that call still points at the
    ''' old, disposed table.
    ''' </summary>
    Public DT_Shape As DataTable

    Public Sub New()
        ' The table has its full schema as soon as the object exists, so AddShape and GetZOrder
        ' can run on a new instance.
        Call CreateTable()
    End Sub

    ''' <summary>
    ''' データテーブルを初期化する
    ''' </summary>
    Public Sub Initialize()
        ' Disposing and recreating gives an empty table with the same schema rather than clearing
        ' rows in place.
        DT_Shape.Dispose()
        DT_Shape = Nothing
        CreateTable()
    End Sub

    ''' <summary>
    ''' データテーブルを作成する
    ''' </summary>
    Public Sub CreateTable()
        DT_Shape = New DataTable(tblShape)
        Call SetDC(DT_Shape)
    End Sub

    ''' <summary>
    ''' データテーブルに列を定義する
    ''' </summary>
    ''' <param name="DT">列の定義を行うデータテーブル</param>
    Public Sub SetDC(ByRef DT As DataTable)
        Dim dc As DataColumn
        Dim PK(0) As DataColumn

        'ID
        dc = New DataColumn(clmShape_ID, GetType(String))

        ' The column is added before it becomes the primary key; the key lets Rows.Find look
        ' shapes up by ID in SendToBack and BringToFlont, and makes Rows.Add reject a duplicate
        ' ID.
        DT.Columns.Add(dc)
        PK(0) = dc

        DT.PrimaryKey = PK

        dc = New DataColumn(clmShape_Type, GetType(ShapeType))
        DT.Columns.Add(dc)

        '図形X座標[p]
        dc = New DataColumn(clmShape_X, GetType(Single))
        DT.Columns.Add(dc)

        '図形Y座標[p]
        dc = New DataColumn(clmShape_Y, GetType(Single))
        DT.Columns.Add(dc)

        '図形幅[p]
        dc = New DataColumn(clmShape_Width, GetType(Single))
        DT.Columns.Add(dc)

        '図形高さ[p]
        dc = New DataColumn(clmShape_Height, GetType(Single))
        DT.Columns.Add(dc)

        '図形幅[mm]
        dc = New DataColumn(clmShape_W_mm, GetType(Single))
        ' A default of 0 covers rows whose millimetre size SetShape has not yet computed, such as
        ' those just made by AddShape.
        dc.DefaultValue = 0
        DT.Columns.Add(dc)

        '図形高さ[mm]
        dc = New DataColumn(clmShape_H_mm, GetType(Single))
        dc.DefaultValue = 0
        DT.Columns.Add(dc)

        '図形ローテーション
        dc = New DataColumn(clmShape_Rotation, GetType(Single))
        DT.Columns.Add(dc)

        '図形Z順序
        dc = New DataColumn(clmShape_ZOrder, GetType(Integer))
        ' No default here; every method in this class that adds a row sets Z order itself, and
        ' GetZOrder compares this column across all rows.
        DT.Columns.Add(dc)

        '背景色
        dc = New DataColumn(clmShape_BackgroundColor, GetType(String))
        ' Colors are stored as the text produced by General_Graphics.GetHexColor_fromColor rather
        ' than as Color values.
        DT.Columns.Add(dc)

        '枠線幅
        dc = New DataColumn(clmShape_BorderWidth, GetType(Single))
        DT.Columns.Add(dc)

        '枠線色
        dc = New DataColumn(clmShape_BorderColor, GetType(String))
        DT.Columns.Add(dc)

        '対応付けられたテキストボックスのテキストID
        dc = New DataColumn(clmShape_TextID, GetType(String))
        DT.Columns.Add(dc)

    End Sub

    ''' <summary>
    ''' データ行を追加する
    ''' </summary>
    ''' <param name="cd">追加する座標</param>
    ''' <param name="shapeType">追加する図形の種類</param>
    ''' <returns>追加したデータ行</returns>
    Public Function AddShape(ByVal cd As PointF, ByVal shapeType As ShapeType) As DataRow
        ' Builds a zero-sized shape at the given point, leaving SetShape to fill in real bounds
        ' later. The Z order is computed before this row is added, so the new row is not part of
        ' its own maximum.
        Dim DR_Shape As DataRow = DT_Shape.NewRow
        DR_Shape(clmShape_ID) = "SHP_" & General.GetID()
        DR_Shape(clmShape_Type) = shapeType
        DR_Shape(clmShape_X) = cd.X
        DR_Shape(clmShape_Y) = cd.Y
        DR_Shape(clmShape_Width) = 0
        DR_Shape(clmShape_Height) = 0
        DR_Shape(clmShape_Rotation) = 0
        DR_Shape(clmShape_ZOrder) = GetZOrder()
        DR_Shape(clmShape_BackgroundColor) = General_Graphics.GetHexColor_fromColor(Color.White)
        ' New shapes start with a white fill and a border of width 2 in black.
        DR_Shape(clmShape_BorderWidth) = 2
        DR_Shape(clmShape_BorderColor) = General_Graphics.GetHexColor_fromColor(Color.Black)

        '図形に対応するテキストボックスのデータ行を作成する
        Dim DR_Text As DataRow = StartUp.MSP.DSZ.Text.AddDR()

        ' Text.AddDR has already added the text row to its table, so the linked text row is in
        ' place before the shape row is added below.
        DR_Shape(clmShape_TextID) = DR_Text(MSP_Text.clmText_ID).ToString

        DT_Shape.Rows.Add(DR_Shape)
        Return DR_Shape
    End Function

    ''' <summary>
    ''' データ行を削除する
    ''' </summary>
    ''' <param name="DR_Shape">図形のデータ行</param>
    Public Sub RemoveShape(ByVal DR_Shape As Object)
        ' Takes any object and does nothing for Nothing. The linked text row is removed first;
        ' RemoveText ignores an ID it cannot find, so a shape whose text is already gone is still
        ' removed.
        If IsNothing(DR_Shape) = False Then
            Dim textID As String = DR_Shape(clmShape_TextID).ToString
            '図形に対応するテキストを削除する
            StartUp.MSP.DSZ.Text.RemoveText(textID)
            DT_Shape.Rows.Remove(DR_Shape)
        End If
    End Sub

    ''' <summary>
    ''' 座標設定
    ''' </summary>
    ''' <param name="DR">対象のデータ行</param>
    ''' <param name="lastCd">開始座標</param>
    ''' <param name="cd">終了座標</param>
    ''' <returns>対象のデータ行</returns>
    Public Function SetShape(ByRef DR As DataRow, ByVal lastCd As PointF, ByVal cd As PointF) As DataRow
        '正規化した座標を取得する
        Dim x As Single = CType(IIf(lastCd.X < cd.X, lastCd.X, cd.X), Single)
        ' Normalises the drag so X,Y is the top-left corner and width and height are never
        ' negative, whichever way the drag went. Example: lastCd (50,80) and cd (20,100) give x
        ' 20, y 80, x2 50, y2 100, so Width 30 and Height 20.
        Dim y As Single = CType(IIf(lastCd.Y < cd.Y, lastCd.Y, cd.Y), Single)
        Dim x2 As Single = CType(IIf(lastCd.X < cd.X, cd.X, lastCd.X), Single)
        Dim y2 As Single = CType(IIf(lastCd.Y < cd.Y, cd.Y, lastCd.Y), Single)

        '座標を格納
        DR(clmShape_X) = x
        DR(clmShape_Y) = y
        DR(clmShape_Width) = x2 - x
        DR(clmShape_Height) = y2 - y

        '画面解像度を取得する
        Dim Resolution As DousenzuLayout.Resolution = StartUp.MSP.DSZ.Layout.GetResolution()

        ' Millimetre sizes come from the layout's distance between the two edges at the current
        ' resolution, multiplied by 1000, using Resolution.HOR for width and Resolution.VER for
        ' height.
        DR(clmShape_W_mm) = StartUp.MSP.DSZ.Layout.GetHorizontalDistance(x, x2, Resolution.HOR) * 1000
        DR(clmShape_H_mm) = StartUp.MSP.DSZ.Layout.GetHorizontalDistance(y, y2, Resolution.VER) * 1000

        ' Returns the same row that was changed in place.
        Return DR
    End Function

    ''' <summary>
    ''' 図形のコピーを作成する
    ''' </summary>
    ''' <param name="DR_Shape">コピーする図形のデータ行</param>
    ''' <param name="offsetSize">位置ずれの幅 (画面上の座標ではなく，板図上の座標のため古い解像度とは整合しない点に注意)</param>
    Public Function CopyShape(ByVal DR_Shape As DataRow, ByVal offsetSize As SizeF) As DataRow
        ' Stays Nothing when DR_Shape is Nothing; otherwise the returned row has already been
        ' added to the table.
        Dim DR_ShapeNew As DataRow = Nothing
        If IsNothing(DR_Shape) = False Then
            'データ行の作成
            DR_ShapeNew = DT_Shape.NewRow
            ' ItemArray copies every column, Z order, size and colors included, so the copy shares
            ' the source's Z order until reordered; ID, position and text link are overwritten
            ' below.
            DR_ShapeNew.ItemArray = DR_Shape.ItemArray

            '一意のIDを取得
            DR_ShapeNew(clmShape_ID) = "SHP_" & General.GetID()

            '座標を移動
            DR_ShapeNew(clmShape_X) = DR_Shape(clmShape_X) + offsetSize.Width
            ' The offset is added to the source's coordinates, so X 100 with an offset width of 10
            ' gives the copy X 110.
            DR_ShapeNew(clmShape_Y) = DR_Shape(clmShape_Y) + offsetSize.Height

            '対応テキストのコピー

            Dim DR_TextNew As DataRow = StartUp.MSP.DSZ.Text.CopyText(DR_Shape(clmShape_TextID).ToString)

            ' The copy gets its own duplicated text row with a new ID, so editing one shape's text
            ' leaves the other's unchanged.
            DR_ShapeNew(clmShape_TextID) = DR_TextNew(MSP_Text.clmText_ID).ToString

            DT_Shape.Rows.Add(DR_ShapeNew)
        End If

        Return DR_ShapeNew
    End Function

    ''' <summary>
    ''' 図形を移動する
    ''' </summary>
    ''' <param name="DR_Shape">移動する図形のデータ行</param>
    ''' <param name="offsetSize">位置ずれの幅 (画面上の座標ではなく，板図上の座標のため古い解像度とは整合しない点に注意)</param>
    Public Sub MoveShape(ByVal DR_Shape As DataRow, ByVal offsetSize As SizeF)
        ' Moves in place by adding the offset; the millimetre sizes and the linked text row are
        ' left as they are.
        If IsNothing(DR_Shape) = False Then
            DR_Shape(clmShape_X) = DR_Shape(clmShape_X) + offsetSize.Width
            DR_Shape(clmShape_Y) = DR_Shape(clmShape_Y) + offsetSize.Height
        End If
    End Sub

    ''' <summary>
    ''' Z順序を取得する
    ''' </summary>
    Public Function GetZOrder() As Integer
        ' Starting at Integer.MinValue makes any stored Z order win the first comparison. With Z
        ' orders 0, 3 and 1 the result is 4; on an empty table the loop does nothing and the
        ' result is Integer.MinValue + 1.
        Dim maxZOrder As Integer = Integer.MinValue

        For Each DR_Shape As DataRow In DT_Shape.Rows
            If maxZOrder < DR_Shape(clmShape_ZOrder) Then
                maxZOrder = DR_Shape(clmShape_ZOrder)
            End If
        Next

        '最大Z順序を取得し，それに1を加算した値を返す
        Return maxZOrder + 1
    End Function

    ''' <summary>
    ''' テキストボックスのデータ行を整形する
    ''' </summary>
    Public Sub SetTextDatarow()
        'データ行の作成
        Dim DR_Shape As DataRow = StartUp.MSP.DSZ.Shape.DT_Shape.NewRow

        '一意のIDを取得
        DR_Shape(clmShape_ID) = "SHP_" & General.GetID()

        '初期値を入力
        DR_Shape(clmShape_Type) = 0
        ' Creates a 128 by 128 shape at the origin together with its own text row, building both
        ' rows directly instead of through Text.AddDR. It writes into the table reached through
        ' StartUp.MSP.DSZ rather than this instance's DT_Shape. Z order here is the current row
        ' count, so 3 existing rows give 3.
        DR_Shape(clmShape_X) = 0
        DR_Shape(clmShape_Y) = 0
        DR_Shape(clmShape_Width) = 128
        DR_Shape(clmShape_Height) = 128
        DR_Shape(clmShape_Rotation) = 0
        DR_Shape(clmShape_ZOrder) = StartUp.MSP.DSZ.Shape.DT_Shape.Rows.Count
        DR_Shape(clmShape_BackgroundColor) = General_Graphics.GetHexColor_fromColor(Color.White)
        DR_Shape(clmShape_BorderWidth) = 1
        DR_Shape(clmShape_BorderColor) = General_Graphics.GetHexColor_fromColor(Color.Red)
        DR_Shape(clmShape_Type) = 0

        ' The text ID is generated here and written into both rows, which is what pairs this shape
        ' with its text row.
        DR_Shape(clmShape_TextID) = "TXT_" & General.GetID()

        '図形に対応するテキストボックスのデータ行を作成する
        Dim DR_Text As DataRow = StartUp.MSP.DSZ.Text.DT_Text.NewRow

        DR_Text(MSP_Text.clmText_ID) = DR_Shape(clmShape_TextID).ToString
        ' The text starts out showing its own ID as its string.
        DR_Text(MSP_Text.clmText_String) = DR_Text(MSP_Text.clmText_ID).ToString
        DR_Text(MSP_Text.clmText_X) = 0
        DR_Text(MSP_Text.clmText_Y) = 0
        DR_Text(MSP_Text.clmText_Width) = 128
        DR_Text(MSP_Text.clmText_Height) = 128
        DR_Text(MSP_Text.clmText_Rotation) = 0
        DR_Text(MSP_Text.clmText_ZOrder) = StartUp.MSP.DSZ.Text.DT_Text.Rows.Count
        ' StringFormat.GenericDefault replaces the centred format that the Text table sets as its
        ' column default.
        DR_Text(MSP_Text.clmText_StringFormat) = System.Drawing.StringFormat.GenericDefault
        ' Font settings are copied from the ucDOC control's current font at the time of the call.
        DR_Text(MSP_Text.clmText_FontName) = StartUp.MSP.DSZ.Controls.ucDOC.Font.Name
        DR_Text(MSP_Text.clmText_FontSize) = StartUp.MSP.DSZ.Controls.ucDOC.Font.Size
        DR_Text(MSP_Text.clmText_IsBold) = StartUp.MSP.DSZ.Controls.ucDOC.Font.Bold
        DR_Text(MSP_Text.clmText_IsItalic) = StartUp.MSP.DSZ.Controls.ucDOC.Font.Italic
        DR_Text(MSP_Text.clmText_Color) = General_Graphics.GetHexColor_fromColor(Color.Magenta)

        ' The shape row is added before the text row, both to the tables reached through StartUp.
        StartUp.MSP.DSZ.Shape.DT_Shape.Rows.Add(DR_Shape)
        StartUp.MSP.DSZ.Text.DT_Text.Rows.Add(DR_Text)
    End Sub


    ''' <summary>
    ''' テキストボックスのデータ行を追加する
    ''' </summary>
    Public Sub AddDatarow()
        'データ行の作成
        Dim DR_Shape As DataRow = StartUp.MSP.DSZ.Shape.DT_Shape.NewRow

        '一意のIDを取得
        DR_Shape(clmShape_ID) = "SHP_" & General.GetID()

        '初期値を入力
        DR_Shape(clmShape_Type) = 0
        ' Builds a default shape and text pair: a 128 by 128 shape at the origin with a red border
        ' of width 1, Z order equal to the current row count, and a linked text row whose string
        ' is its own ID.
        DR_Shape(clmShape_X) = 0
        DR_Shape(clmShape_Y) = 0
        DR_Shape(clmShape_Width) = 128
        DR_Shape(clmShape_Height) = 128
        DR_Shape(clmShape_Rotation) = 0
        DR_Shape(clmShape_ZOrder) = StartUp.MSP.DSZ.Shape.DT_Shape.Rows.Count
        DR_Shape(clmShape_BackgroundColor) = General_Graphics.GetHexColor_fromColor(Color.White)
        DR_Shape(clmShape_BorderWidth) = 1
        DR_Shape(clmShape_BorderColor) = General_Graphics.GetHexColor_fromColor(Color.Red)
        DR_Shape(clmShape_Type) = 0

        DR_Shape(clmShape_TextID) = "TXT_" & General.GetID()

        '図形に対応するテキストボックスのデータ行を作成する
        Dim DR_Text As DataRow = StartUp.MSP.DSZ.Text.DT_Text.NewRow

        DR_Text(MSP_Text.clmText_ID) = DR_Shape(clmShape_TextID).ToString
        DR_Text(MSP_Text.clmText_String) = DR_Text(MSP_Text.clmText_ID).ToString
        DR_Text(MSP_Text.clmText_X) = 0
        DR_Text(MSP_Text.clmText_Y) = 0
        DR_Text(MSP_Text.clmText_Width) = 128
        DR_Text(MSP_Text.clmText_Height) = 128
        DR_Text(MSP_Text.clmText_Rotation) = 0
        DR_Text(MSP_Text.clmText_ZOrder) = StartUp.MSP.DSZ.Text.DT_Text.Rows.Count
        DR_Text(MSP_Text.clmText_StringFormat) = System.Drawing.StringFormat.GenericDefault
        DR_Text(MSP_Text.clmText_FontName) = StartUp.MSP.DSZ.Controls.ucDOC.Font.Name
        DR_Text(MSP_Text.clmText_FontSize) = StartUp.MSP.DSZ.Controls.ucDOC.Font.Size
        DR_Text(MSP_Text.clmText_IsBold) = StartUp.MSP.DSZ.Controls.ucDOC.Font.Bold
        DR_Text(MSP_Text.clmText_IsItalic) = StartUp.MSP.DSZ.Controls.ucDOC.Font.Italic
        DR_Text(MSP_Text.clmText_Color) = General_Graphics.GetHexColor_fromColor(Color.Magenta)

        ' Both rows go into the tables reached through StartUp, not necessarily this instance's
        ' DT_Shape.
        StartUp.MSP.DSZ.Shape.DT_Shape.Rows.Add(DR_Shape)
        StartUp.MSP.DSZ.Text.DT_Text.Rows.Add(DR_Text)
    End Sub

    ''' <summary>
    ''' 図形を背面に移動する
    ''' </summary>
    ''' <param name="ShapeID">背面へ移動する図形のID</param>
    Public Sub SendToBack(ByVal ShapeID As String)
        'ZOrderの昇順にソート
        '対象の図形のZOrderを1番目としてセットする
        '対象の図形以外のZOrderをその後に再採番する
        Dim ZOrder As Integer = 0
        Dim DR_Shape As DataRow
        ' The sorted snapshot is taken before any Z order changes; the ID as second sort key gives
        ' rows with equal Z order a fixed order.
        Dim DRs As DataRow() = DT_Shape.Select("", "[" & clmShape_ZOrder & "] ASC,[" & clmShape_ID & "] ASC")

        ' The target takes 0 and the rest are renumbered from 1 in their previous order, which
        ' also closes gaps. Example: A 0, B 5, C 7 with C sent back gives C 0, A 1, B 2. An
        ' unknown ID just renumbers all shapes from 0.
        DR_Shape = DT_Shape.Rows.Find(ShapeID)
        If IsNothing(DR_Shape) = False Then
            DR_Shape(clmShape_ZOrder) = ZOrder
            ZOrder += 1
        End If
        For Each DR_Shape In DRs
            ' Skipping the target keeps it from being renumbered a second time.
            If DR_Shape(clmShape_ID).ToString <> ShapeID Then
                DR_Shape(clmShape_ZOrder) = ZOrder
                ZOrder += 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' 図形を前面に移動する
    ''' </summary>
    ''' <param name="ShapeID">前面へ移動する図形のID</param>
    Public Sub BringToFlont(ByVal ShapeID As String)
        'ZOrderの昇順にソート
        '対象の図形以外を先にZOrderを再採番
        '最後に対象の図形のZOrderを最後としてセットする
        Dim ZOrder As Integer = 0
        Dim DR_Shape As DataRow
        ' Same snapshot and sort as SendToBack, taken before any change.
        Dim DRs As DataRow() = DT_Shape.Select("", "[" & clmShape_ZOrder & "] ASC,[" & clmShape_ID & "] ASC")

        ' Every other shape is renumbered 0, 1, 2 and so on in its previous order, leaving the
        ' next number for the target. Example: A 0, B 5, C 7 with A brought to front gives B 0, C
        ' 1, A 2.
        For Each DR_Shape In DRs
            If DR_Shape(clmShape_ID).ToString <> ShapeID Then
                DR_Shape(clmShape_ZOrder) = ZOrder
                ZOrder += 1
            End If
        Next

        ' If the ID is not found, only the renumbering of the other shapes takes effect.
        DR_Shape = DT_Shape.Rows.Find(ShapeID)
        If IsNothing(DR_Shape) = False Then
            DR_Shape(clmShape_ZOrder) = ZOrder
        End If
    End Sub
End Class
