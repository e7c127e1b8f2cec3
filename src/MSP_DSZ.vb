Option Explicit On
Imports System.Drawing.Drawing2D

''' <summary>
''' Paints the lines stored in MSP.DSZ.Dousen, taking colour, width and dash style from the Kondate
''' or Shokuzai definition tables.
''' </summary>
Public Class LayerItem_Dousen
    Inherits LayerItemBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Name As String)
        MyBase.New(Name)
    End Sub

    ''' <summary>
    ''' The base Paint runs first. Nothing is drawn when DT_Dousen is Nothing. A pen is created and
    ''' disposed for each row, so one row's style never carries over to the next.
    ''' </summary>
    Public Overrides Sub Paint(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As Graphics, DisplaySet As DisplaySet)
        MyBase.Paint(bgw, gr, DisplaySet)
        If IsNothing(MSP.DSZ.Dousen.DT_Dousen) Then
            Exit Sub
        End If
        '■ 描画環境変更
        gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        '◇ LineSet用 Pen, Brush, FontSetを作成 InitializeGraphicsで作成すると画質が低下します。
        Dim pen_Whitebk As Pen = New Pen(Color.FromArgb(&HFF, 255, 255, 255), 5 / DisplaySet.Scale)
        Dim sb_White As SolidBrush = New SolidBrush(Color.White)
        Dim sb_Black As SolidBrush = New SolidBrush(Color.Black)

        Dim f As Font = New Font(FrmMain.Font.Name, 14, FontStyle.Bold, GraphicsUnit.Point)
        Dim sf As New StringFormat

        Dim Dousen_ID As String
        Dim Dousen_DfnID As String
        Dim DRDefine As DataRow
        Dim LineCL As String
        Dim LineWD As Integer
        Dim LineST As String
        Dim X, Y As Single
        ' MaxLen is the leftward offset used to invent a start point for a line that has only one
        ' stored point. It is reset to 4 for every row.
        Dim MaxLen As Single = 4
        Dim PointF() As PointF = {}

        Dim GP As Drawing2D.GraphicsPath = New GraphicsPath
        ' An empty filter selects every row. Sorting by ZOrder draws higher ZOrder rows later, so
        ' they paint on top. ID breaks ties, which keeps the overlap order stable between
        ' repaints.
        For Each DR As DataRow In MSP.DSZ.Dousen.DT_Dousen.Select("", "[ZOrder] ASC,[ID] ASC")
            Dousen_ID = CStr(DR.Item("ID"))
            Dousen_DfnID = CStr(DR.Item("DefineID"))

            ' DefineID is looked up by primary key, Kondate table first. A match there wins even
            ' if the same key also exists in the Shokuzai table. A row matching neither table is
            ' skipped and not drawn.
            DRDefine = MSP.DSZ.DousenDefine_Kondate.DT_DsnKondate.Rows.Find(Dousen_DfnID)
            If IsNothing(DRDefine) Then
                DRDefine = MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows.Find(Dousen_DfnID)
                If IsNothing(DRDefine) Then
                    Continue For
                Else
                    LineCL = DRDefine.Item("Shokuzai_LineColor").ToString
                    LineWD = CInt(DRDefine.Item("Shokuzai_LineWidth"))
                    LineST = CStr(DRDefine.Item("Shokuzai_LineStyle"))
                End If
            Else
                LineCL = DRDefine.Item("Kondate_LineColor").ToString
                LineWD = CInt(DRDefine.Item("Kondate_LineWidth"))
                LineST = CStr(DRDefine.Item("Kondate_LineStyle"))
            End If

            ' The width column is rounded by CInt and used directly as the pen width in drawing
            ' units.
            Dim pen_Line As Pen = New Pen(General_Graphics.GetColor_fromHexColor(LineCL), LineWD)
            ' Each known style name selects a DashStyle. Any other value, including an empty
            ' string, falls back to Solid.
            Select Case LineST
                Case "実線"
                    pen_Line.DashStyle = Drawing2D.DashStyle.Solid
                Case "破線"
                    pen_Line.DashStyle = Drawing2D.DashStyle.Dash
                Case "二点鎖線"
                    pen_Line.DashStyle = Drawing2D.DashStyle.DashDotDot
                Case Else
                    pen_Line.DashStyle = Drawing2D.DashStyle.Solid
            End Select
            pen_Whitebk.Width = LineWD + 2
            sb_Black.Color = pen_Line.Color

            MaxLen = 4

            ' Single quotes are doubled because the ID is embedded in a DataTable filter literal.
            ' Without this, an apostrophe in an ID would break the filter. Points come back in
            ' Index order, so the line follows the stored sequence.
            Dim PointRows() As DataRow = MSP.DSZ.Dousen.DT_Point.Select("[DousenID] = '" & Dousen_ID.Replace("'", "''") & "'", "[Index] ASC")
            ' A single point becomes a two-point array with an invented start point MaxLen units
            ' to the left. For example, (100,50) gives (96,50) to (100,50). No line is drawn for
            ' it, only the right-pointing arrowhead. Zero points leave the array empty, so nothing
            ' is drawn at all.
            If PointRows.Length = 1 Then
                ReDim PointF(1)
                X = CSng(PointRows(0).Item("X"))
                Y = CSng(PointRows(0).Item("Y"))
                PointF(0) = New PointF(X - MaxLen, Y)
                PointF(1) = New PointF(X, Y)
            ElseIf PointRows.Length >= 2 Then
                ReDim PointF(PointRows.Length - 1)
                For j As Integer = 0 To PointRows.Length - 1
                    X = CSng(PointRows(j).Item("X"))
                    Y = CSng(PointRows(j).Item("Y"))
                    PointF(j).X = X
                    PointF(j).Y = Y
                Next
                ' DrawLines is called only here, because it needs at least two points.
                gr.DrawLines(pen_Line, PointF)
            Else
                PointF = {}
            End If
            If PointF.Length >= 2 Then
                ' The arrowhead follows the direction of the last segment, from the second-to-last
                ' point to the last point.
                General_DrawShape.DrawArrowHead(gr, pen_Line, PointF(PointF.Length - 2), PointF(PointF.Length - 1), 16, 30)
            End If

            pen_Line.Dispose()
            pen_Line = Nothing
        Next

        '■ オブジェクトの解放
        f.Dispose()
        f = Nothing
        sf.Dispose()
        sf = Nothing
        GP.Dispose()
        GP = Nothing
        pen_Whitebk.Dispose()
        pen_Whitebk = Nothing
        sb_Black.Dispose()
        sb_Black = Nothing
        sb_White.Dispose()
        sb_White = Nothing
    End Sub
End Class

''' <summary>
''' Paints the legend panel, drawing only the legend rows whose Legend_Type is DSZ_kuiki or
''' DSZ_Dousen.
''' </summary>
Public Class LayerItem_DousenzuLegend
    Inherits LayerItemBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Name As String)
        MyBase.New(Name)
    End Sub

    Public Overrides Sub Paint(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As Graphics, DisplaySet As DisplaySet)
        MyBase.Paint(bgw, gr, DisplaySet)

        gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Layout is adjusted before any drawing. An empty legend table calls FixWithoutLegend;
        ' otherwise SetLegendSize runs. Both run on every paint.
        If MSP.DSZ.Legend.DT_Legend.Rows.Count = 0 Then
            MSP.DSZ.Layout.FixWithoutLegend()
        Else
            MSP.DSZ.Layout.SetLegendSize()
        End If

        Dim LegendRow As DataRow
        For i As Integer = 0 To MSP.DSZ.Legend.DT_Legend.Rows.Count - 1
            LegendRow = MSP.DSZ.Legend.DT_Legend.Rows(i)
            ' Rows are handled in table order. Legend types other than the two listed are skipped
            ' without drawing.
            Select Case LegendRow.Item("Legend_Type")
                Case MSP_Legend.LegendType.DSZ_kuiki
                    Paint_KuikiLegend(bgw, gr, DisplaySet, LegendRow)
                Case MSP_Legend.LegendType.DSZ_Dousen
                    Paint_DousenLegend(bgw, gr, DisplaySet, LegendRow)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Fills the legend box white, then stacks rows downward from the legend's top-left corner.
    ''' Each row has a text cell and an 80-unit sample cell holding an arrow. ItemY grows by ItemH
    ''' for each row drawn. No check keeps the rows inside Legend_Height.
    ''' </summary>
    Public Sub Paint_DousenLegend(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As Graphics,
                             DisplaySet As DisplaySet, DR_Legend As DataRow)

        Dim font As New Font(FrmMain.Font.Name, 7, FontStyle.Regular)
        Dim LegendX As Single = CSng(DR_Legend.Item("Legend_X"))
        Dim LegendY As Single = CSng(DR_Legend.Item("Legend_Y"))
        Dim LegendW As Single = CSng(DR_Legend.Item("Legend_Width"))
        Dim LegendH As Single = CSng(DR_Legend.Item("Legend_Height"))
        gr.FillRectangle(Brushes.White, LegendX, LegendY, LegendW, LegendH)

        Dim ItemX As Single = CSng(DR_Legend.Item("Legend_X"))
        Dim ItemY As Single = CSng(DR_Legend.Item("Legend_Y"))
        ' The text cell is the item width minus the 80 units reserved for the sample. For example,
        ' an item width of 200 gives a 120-wide text cell, and the sample then spans X+120 to
        ' X+200.
        Dim ItemW As Single = CSng(DR_Legend.Item("Legend_ItemWidth") - 80)
        Dim ItemH As Single = CSng(DR_Legend.Item("Legend_ItemHeight"))

        Dim rect As Rectangle
        Dim Kondate_ID As String
        Dim Kondate As String
        Dim Kondate_LineColor As String
        Dim Kondate_LineWidth As Single
        Dim Kondate_LineStyle As String
        Dim DR() As DataRow
        ' One pen is reused for every row. Its colour, width and dash style are all reassigned
        ' before each use.
        Dim penKondate As Pen = New Pen(Color.Black, 1)
        Dim penRect As Pen = New Pen(Color.Black, 2)
        For Each DR_DsnDsz As DataRow In MSP.DSZ.DousenDefine_Kondate.DT_DsnKondate.Rows
            ' A hidden Kondate row is skipped together with all of its Shokuzai rows, because the
            ' nested loop sits inside this iteration.
            If DR_DsnDsz.Item("Kondate_IsVisible") = False Then Continue For

            rect = New Rectangle(CInt(ItemX), CInt(ItemY), CInt(ItemW), CInt(ItemH))
            Kondate_ID = DR_DsnDsz.Item("Kondate_ID").ToString
            Kondate_LineColor = DR_DsnDsz.Item("Kondate_LineColor").ToString
            ' Val reads the leading number of the text, so a non-numeric width becomes 0.
            Kondate_LineWidth = CSng(Val(DR_DsnDsz.Item("Kondate_LineWidth").ToString))
            Kondate_LineStyle = DR_DsnDsz.Item("Kondate_LineStyle").ToString
            Kondate = DR_DsnDsz.Item("Kondate")
            DrawStringInRectangle(gr, Kondate, font, Color.Black, Color.White, Color.Black, rect)

            penKondate.Color = General_Graphics.GetColor_fromHexColor(Kondate_LineColor)
            penKondate.Width = Kondate_LineWidth
            Select Case Kondate_LineStyle
                Case "実線"
                    penKondate.DashStyle = DashStyle.Solid
                Case "破線"
                    penKondate.DashStyle = DashStyle.Dash
                Case "二点鎖線"
                    penKondate.DashStyle = DashStyle.DashDotDot
                Case Else
                    penKondate.DashStyle = DashStyle.Solid
            End Select

            Dim LegendLine_X As Single = ItemX + ItemW
            Dim LegendLine_Y As Single = ItemY
            Dim LegendLine_W As Single = 80
            Dim LegendLine_H As Single = ItemH
            Dim rectSample As RectangleF = New RectangleF(LegendLine_X, LegendLine_Y, LegendLine_W, LegendLine_H)
            ' Full_rect starts at this Kondate's row and spans both cells. Its height is set only
            ' after the Shokuzai rows are drawn, so the thick border wraps the whole group.
            Dim Full_rect As RectangleF = New RectangleF(ItemX, LegendLine_Y, ItemW + LegendLine_W, LegendLine_H)
            ' The sample arrow runs horizontally through the row's middle, from 8 units inside the
            ' cell to 24 units short of its right edge. With a width of 80 that is X+8 to X+56,
            ' leaving room for the arrowhead.
            Dim pts() As PointF = {
                New PointF(LegendLine_X + 8, LegendLine_Y + LegendLine_H / 2),
                New PointF(LegendLine_X + LegendLine_W - 16 - 8, LegendLine_Y + LegendLine_H / 2)
            }
            gr.FillRectangle(Brushes.White, rectSample)
            gr.DrawRectangle(Pens.Black, rectSample.X, rectSample.Y, rectSample.Width, rectSample.Height)
            gr.DrawLines(penKondate, pts)
            General_DrawShape.DrawArrowHead(gr, penKondate, pts(0), pts(1), 16, 30)

            ' Advancing here places the first Shokuzai row directly below its Kondate row.
            ItemY += ItemH

            ' Selects the Shokuzai rows linked to this Kondate, with quotes doubled for the filter
            ' literal.
            DR = MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Select("[Shokuzai_KondateID] = '" & Kondate_ID.Replace("'", "''") & "'")
            For Each DR_DsnShokuzai As DataRow In DR
                If DR_DsnShokuzai.Item("Shokuzai_IsVisible") = False Then Continue For

                rect = New Rectangle(CInt(ItemX), CInt(ItemY), CInt(ItemW), CInt(ItemH))
                Kondate_LineColor = DR_DsnShokuzai.Item("Shokuzai_LineColor").ToString
                Kondate_LineWidth = CSng(Val(DR_DsnShokuzai.Item("Shokuzai_LineWidth").ToString))
                Kondate_LineStyle = DR_DsnShokuzai.Item("Shokuzai_LineStyle").ToString
                Kondate = DR_DsnShokuzai.Item("Shokuzai")
                DrawStringInRectangle(gr, Kondate, font, Color.Black, Color.White, Color.Black, rect)

                penKondate.Color = General_Graphics.GetColor_fromHexColor(Kondate_LineColor)
                penKondate.Width = Kondate_LineWidth
                Select Case Kondate_LineStyle
                    Case "実線"
                        penKondate.DashStyle = DashStyle.Solid
                    Case "破線"
                        penKondate.DashStyle = DashStyle.Dash
                    Case "二点鎖線"
                        penKondate.DashStyle = DashStyle.DashDotDot
                    Case Else
                        penKondate.DashStyle = DashStyle.Solid
                End Select

                LegendLine_X = ItemX + ItemW
                LegendLine_Y = ItemY
                LegendLine_W = 80
                LegendLine_H = ItemH
                rectSample = New RectangleF(LegendLine_X, LegendLine_Y, LegendLine_W, LegendLine_H)
                pts = {
                    New PointF(LegendLine_X + 8, LegendLine_Y + LegendLine_H / 2),
                    New PointF(LegendLine_X + LegendLine_W - 16 - 8, LegendLine_Y + LegendLine_H / 2)
                }
                gr.FillRectangle(Brushes.White, rectSample)
                gr.DrawRectangle(Pens.Black, rectSample.X, rectSample.Y, rectSample.Width, rectSample.Height)
                gr.DrawLines(penKondate, pts)
                General_DrawShape.DrawArrowHead(gr, penKondate, pts(0), pts(1), 16, 30)

                ItemY += ItemH
            Next
            ' One row height is added per visible ingredient drawn. For
            ' example, 3 visible ingredients at height 20 add 60.
            Full_rect.Height = ItemY - Full_rect.Y
            ' The 2-unit black border is drawn after the rows, so it sits over their cell edges.
            gr.DrawRectangle(penRect, Full_rect.X, Full_rect.Y, Full_rect.Width, Full_rect.Height)
        Next

        font.Dispose()
        font = Nothing
        penKondate.Dispose()
        penKondate = Nothing
        penRect.Dispose()
        penRect = Nothing
    End Sub

    '■ 区域凡例を描画
    ''' <summary>
    ''' 区域凡例を描画
    ''' </summary>
    Public Sub Paint_KuikiLegend(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As Graphics,
                             DisplaySet As DisplaySet, DR_Legend As DataRow)

        ' Draws one caption box for each KuikiDefine row whose IsLegendItem is true. The box
        ' background comes from that row's BackColor hex string. No sample cell is drawn, but the
        ' text width still excludes 80 units, which keeps this column the same width as Dousen
        ' legend text cells.
        Dim font As New Font(FrmMain.Font.Name, 7, FontStyle.Regular)
        Dim LegendX As Single = CSng(DR_Legend.Item("Legend_X"))
        Dim LegendY As Single = CSng(DR_Legend.Item("Legend_Y"))
        Dim LegendW As Single = CSng(DR_Legend.Item("Legend_Width"))
        Dim LegendH As Single = CSng(DR_Legend.Item("Legend_Height"))
        gr.FillRectangle(Brushes.White, LegendX, LegendY, LegendW, LegendH)

        Dim ItemX As Single = CSng(DR_Legend.Item("Legend_X"))
        Dim ItemY As Single = CSng(DR_Legend.Item("Legend_Y"))
        Dim ItemW As Single = CSng(DR_Legend.Item("Legend_ItemWidth") - 80)
        Dim ItemH As Single = CSng(DR_Legend.Item("Legend_ItemHeight"))

        Dim sb_White As SolidBrush = New SolidBrush(Color.White)

        Dim rect As Rectangle
        Dim Text As String
        Dim TextColor As Color
        For Each dr As DataRow In MSP.KTH.KuikiDefine.DT_KuikiDefine.Rows
            ' The DBNull check must come before the Boolean comparison, so rows with a null flag
            ' are skipped explicitly.
            If IsDBNull(dr("IsLegendItem")) Then Continue For
            If dr("IsLegendItem") = False Then Continue For

            Text = dr("Caption").ToString
            TextColor = General_Graphics.GetColor_fromHexColor(dr("BackColor").ToString)
            rect = New Rectangle(CInt(ItemX), CInt(ItemY), CInt(ItemW), CInt(ItemH))
            ' Color.Empty has zero alpha, so the border pen is invisible and only the filled box
            ' shows.
            DrawStringInRectangle(gr, Text, font, Color.Black, TextColor, Color.Empty, rect)
            ItemY += ItemH
        Next

        font.Dispose()
        font = Nothing
        sb_White.Dispose()
        sb_White = Nothing
    End Sub

    ' 長方形内に文字列を描画する関数
    Private Sub DrawStringInRectangle(g As Graphics, ByVal text As String, ByVal font As Font, ByVal foreColor As Color, ByVal backColor As Color, ByVal borderColor As Color, ByVal rect As Rectangle)
        ' 文字の中央揃えのための StringFormat オブジェクトを作成
        Dim sf As New StringFormat()
        ' Centring on both axes keeps the shrunk text in the middle of its cell.
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' 長方形の大きさに合わせてフォントサイズを調整
        Dim textSize = g.MeasureString(text, font)
        ' A new Font is built from the caller's font so that the shrink loop can dispose fonts
        ' without disposing the caller's.
        Dim newFamily As FontFamily = font.FontFamily
        Dim newSize As Single = font.Size
        Dim newStyle As FontStyle = font.Style
        Dim newFont As New Font(newFamily, newSize, newStyle)
        ' Each pass lowers the size by 0.5 point and measures again, until the text fits both the
        ' width and the height or the size is no longer above 1. Starting from 7 points, the
        ' smallest size reached is 1.0, and text may still overflow at that size.
        While (textSize.Width > rect.Width OrElse textSize.Height > rect.Height) AndAlso newFont.Size > 1
            newFamily = newFont.FontFamily
            newSize = newFont.Size
            newStyle = newFont.Style
            newFont.Dispose()
            newFont = Nothing
            ' The previous font is disposed before it is replaced, so only one shrunk font exists
            ' at a time.
            newFont = New Font(newFamily, newSize - 0.5F, newStyle) ' サイズを少し小さくする
            textSize = g.MeasureString(text, newFont)
        End While

        ' 長方形の背景を背景色で塗りつぶし、枠線を描画
        Dim SB As New SolidBrush(backColor)
        Dim P_Border As New Pen(borderColor)
        ' The fill and border are drawn before the text so the text stays on top. The same brush
        ' is then recoloured and reused for the text.
        g.FillRectangle(SB, rect)
        g.DrawRectangle(P_Border, rect)

        ' 文字列の色を設定
        SB.Color = foreColor

        ' Drawing into the rectangle confines the text to the cell's bounds.
        g.DrawString(text, newFont, SB, rect, sf)

        ' Only the font built here is disposed; the caller still owns the font it passed in.
        newFont.Dispose()
        newFont = Nothing
        SB.Dispose()
        SB = Nothing
        P_Border.Dispose()
        P_Border = Nothing
        sf.Dispose()
        sf = Nothing
    End Sub

End Class
