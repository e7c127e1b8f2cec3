''' <summary>
''' Keeps legend boxes in a DataTable keyed by Legend_ID. Each row has a LegendType, a position, a
''' size, and the per-item width, height and maximum row count that drive that size. AddLegend
''' creates a row with zero size, SetSize then derives the width and height from an item count, and
''' MoveLegend shifts the position. getMaxCoordinates and getMinCoordinates scan all rows for the
''' area the legends cover.
''' </summary>
Public Class MSP_Legend
    Public DT_Legend As System.Data.DataTable  '凡例

    ' テーブル定義
    Public Const ExtLegend As String = "lgd"
    Public Const tblLegend As String = "Legend"

    Public Const clmLegend_ID As String = "Legend_ID"
    Public Const clmLegend_Type As String = "Legend_Type"
    Public Const clmLegend_X As String = "Legend_X"
    Public Const clmLegend_Y As String = "Legend_Y"
    Public Const clmLegend_Width As String = "Legend_Width"
    Public Const clmLegend_Height As String = "Legend_Height"
    Public Const clmLegend_ItemMaxRowCount As String = "Legend_ItemMaxRowCount"
    Public Const clmLegend_ItemWidth As String = "Legend_ItemWidth"
    Public Const clmLegend_ItemHeight As String = "Legend_ItemHeight"
    ''' <summary>
    ''' Stored in Legend_Type as the enum itself, since SetDC gives that column the LegendType type.
    ''' </summary>
    Enum LegendType
        DSZ_kuiki
        DSZ_Dousen
    End Enum

    Sub New()

        ' テーブル作成
        Call CreateTable()

    End Sub
    ''' <summary>
    ''' Has no Nothing check, so DT_Legend must already exist, which the constructor ensures.
    ''' </summary>
    Sub Initialize()

        DT_Legend.Dispose()
        DT_Legend = Nothing

        ' テーブル作成
        Call CreateTable()

    End Sub

    Sub CreateTable()

        'テーブル作成
        DT_Legend = New System.Data.DataTable(tblLegend)

        'カラム定義
        Call SetDC(DT_Legend)

    End Sub

    ''' <summary>
    ''' Adds nine columns with Legend_ID as the only primary key. Legend_ItemMaxRowCount has no
    ''' default, so a row made by NewRow holds DBNull there until it is set.
    ''' </summary>
    Sub SetDC(ByRef DT As DataTable)
        Dim DC As System.Data.DataColumn
        Dim pk(0) As System.Data.DataColumn

        ' 凡例ID
        DC = New DataColumn(clmLegend_ID, GetType(String))
        DT.Columns.Add(DC)
        pk(0) = DC
        DT.PrimaryKey = pk

        ' 凡例タイプ
        DC = New DataColumn(clmLegend_Type, GetType(LegendType))
        DT.Columns.Add(DC)

        ' 座標_X
        DC = New DataColumn(clmLegend_X, GetType(Single))
        DC.DefaultValue = 8
        DT.Columns.Add(DC)

        ' 座標_Y
        DC = New DataColumn(clmLegend_Y, GetType(Single))
        DC.DefaultValue = 8
        DT.Columns.Add(DC)

        ' 幅
        DC = New DataColumn(clmLegend_Width, GetType(Single))
        DC.DefaultValue = 0
        DT.Columns.Add(DC)

        ' 高さ
        DC = New DataColumn(clmLegend_Height, GetType(Single))
        DC.DefaultValue = 0
        DT.Columns.Add(DC)

        ' 凡例項目幅
        DC = New DataColumn(clmLegend_ItemWidth, GetType(Single))
        ' The string defaults "240" and "24" are converted to Single by the column.
        DC.DefaultValue = "240"
        DT.Columns.Add(DC)

        ' 凡例項目高さ
        DC = New DataColumn(clmLegend_ItemHeight, GetType(Single))
        DC.DefaultValue = "24"
        DT.Columns.Add(DC)

        ' 凡例内最大行数
        DC = New DataColumn(clmLegend_ItemMaxRowCount, GetType(Integer))
        DT.Columns.Add(DC)

    End Sub

    ''' <summary>
    ''' Width and height start at 0 until SetSize is called with the item count. ItemHeight arrives
    ''' as an Integer and is stored in a Single column.
    ''' </summary>
    Function AddLegend(ByVal cd As System.Drawing.PointF, ByVal LegendType As LegendType, ByVal ItemWidth As Single, ByVal ItemHeight As Integer, ByVal ItemMaxRowCount As Integer) As DataRow

        Dim DR As DataRow

        DR = DT_Legend.NewRow
        DR(clmLegend_ID) = "LGD_" & GetID()
        DR(clmLegend_Type) = LegendType
        DR(clmLegend_X) = cd.X
        DR(clmLegend_Y) = cd.Y
        DR(clmLegend_Width) = 0
        DR(clmLegend_Height) = 0
        DR(clmLegend_ItemWidth) = ItemWidth
        DR(clmLegend_ItemHeight) = ItemHeight
        DR(clmLegend_ItemMaxRowCount) = ItemMaxRowCount
        DT_Legend.Rows.Add(DR)

        AddLegend = DR

    End Function

    ''' <summary>
    ''' Adds the offset to X and Y in place; a Nothing row is ignored.
    ''' </summary>
    Sub MoveLegend(ByVal DR_Legend As System.Data.DataRow, ByVal offsetSize As System.Drawing.SizeF)
        If IsNothing(DR_Legend) = False Then
            DR_Legend(clmLegend_X) += offsetSize.Width
            DR_Legend(clmLegend_Y) += offsetSize.Height
        End If
    End Sub

    ''' <summary>
    ''' An ItemMaxRowCount of -1 stacks all items in one column, so 5 items of 240 by 24 give a box
    ''' of 240 by 120. Any other value wraps the items into columns of that many rows.
    ''' </summary>
    Sub SetSize(ByVal DR_Legend As System.Data.DataRow, ByVal ItemCount As Integer)
        Dim ItemWidth As Single = DR_Legend(clmLegend_ItemWidth)
        Dim ItemHeight As Single = DR_Legend(clmLegend_ItemHeight)
        Dim ItemMaxRowCount As Integer = DR_Legend(MSP_Legend.clmLegend_ItemMaxRowCount)

        If ItemMaxRowCount = -1 Then
            DR_Legend(clmLegend_Width) = ItemWidth
            DR_Legend(clmLegend_Height) = ItemHeight * ItemCount
        Else
            Dim columnCount As Integer
            ' The / operator on Integers yields a Double, so Ceiling rounds a partial column up: 5
            ' items at 2 rows per column give 3 columns, so the box is 720 wide and 48 high.
            columnCount = Math.Ceiling(ItemCount / ItemMaxRowCount)
            DR_Legend(clmLegend_Width) = ItemWidth * columnCount
            DR_Legend(clmLegend_Height) = ItemHeight * ItemMaxRowCount
        End If
    End Sub

    ''' <summary>
    ''' Returns the largest right edge (X + Width) and the largest bottom edge (Y + Height) over all
    ''' legends; with no rows, both stay Single.MinValue.
    ''' </summary>
    Function getMaxCoordinates() As System.Drawing.PointF
        Dim max_X As Single = Single.MinValue
        Dim max_Y As Single = Single.MinValue
        Dim x As Single
        Dim y As Single

        For Each ndr As DataRow In DT_Legend.Rows
            x = ndr(clmLegend_X) + ndr(clmLegend_Width)
            y = ndr(clmLegend_Y) + ndr(clmLegend_Height)
            If max_X < x Then max_X = x
            If max_Y < y Then max_Y = y
        Next

        Return New System.Drawing.PointF(max_X, max_Y)
    End Function

    ''' <summary>
    ''' Returns the smallest X and Y over all legends, ignoring size; with no rows, both stay
    ''' Single.MaxValue.
    ''' </summary>
    Function getMinCoordinates() As System.Drawing.PointF
        Dim min_X As Single = Single.MaxValue
        Dim min_Y As Single = Single.MaxValue
        Dim x As Single
        Dim y As Single

        For Each ndr As DataRow In DT_Legend.Rows
            x = ndr(clmLegend_X)
            y = ndr(clmLegend_Y)
            If min_X > x Then min_X = x
            If min_Y > y Then min_Y = y
        Next

        Return New System.Drawing.PointF(min_X, min_Y)
    End Function


End Class
