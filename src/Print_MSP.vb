' Prints two page layouts. Page 0 draws one layout and page 1 another, each into the area below a
' header band, using the settings inherited from Print_Base. Paint works out the header and body
' rectangles, and Paint_ZMN then chooses the layout by PageIndex and resets the Graphics transform
' afterwards.
Imports System.Drawing.Drawing2D

Public Class Print_MSP
    Inherits Print_Base

    Public Sub New()

    End Sub

    Public Overrides Sub Paint(gr As Graphics)
        MyBase.Paint(gr)

        'ヘッダー部分
        Dim HeaderRect As New Rectangle(MarginSize, MarginSize,
                                        PageSize.Width - MarginSize * 2, 48 * PrintScale)
        Dim CellBounds As New Rectangle
        Dim MaxCellCount As Integer = 55
        GetPrintCellSize(HeaderRect, MaxCellCount)

        'ZettaiMealNote
        Dim ZMN_Rect As New Rectangle(MarginSize, MarginSize + HeaderRect.Height,
                                      PageSize.Width - MarginSize * 2,
                                      PageSize.Height - HeaderRect.Height - CellBounds.Height - MarginSize * 2)
        ' The body rectangle starts under the header and ends at the bottom margin. CellBounds is
        ' empty, so its height adds 0. Page height 1169, margin 40 and header 48 give y = 88 and
        ' height 1169 - 48 - 80 = 1041.
        Paint_ZMN(gr, ZMN_Rect)
    End Sub

    ''' <summary>
    ''' ZettaiMealNote
    ''' </summary>
    ''' <param name="gr">Graphicsオブジェクト</param>
    ''' <param name="dstRect">描画先矩形座標</param>
    Private Sub Paint_ZMN(gr As Graphics, dstRect As Rectangle)
        ' Scale stays 1.0, so each layout's size and offset are used unscaled.
        Dim Scale As Single = 1.0
        Dim drawRect As Rectangle
        Dim NewDispSet As New DisplaySet

        ' Only pages 0 and 1 pick a layout; any other PageIndex draws nothing but still resets the
        ' transform below.
        Select Case PageIndex
            Case 0
                drawRect = New Rectangle(0, 0,
                                         StartUp.MSP.KTH.KouteihyouArea.PrintArea_W * Scale,
                                         StartUp.MSP.KTH.KouteihyouArea.PrintArea_H * Scale)

                NewDispSet.Size = drawRect.Size
                NewDispSet.ImageSize = drawRect.Size
                NewDispSet.ImageScale = Scale

                Dim LSI As New LayerSetItem_Kouteihyou
                StartUp.MSP.KTH.Layout.PrintPaint(gr, LSI, NewDispSet, dstRect, Scale)
            Case 1
                Dim DSZ_ImgRect As Rectangle = StartUp.MSP.DSZ.getImageRect

                drawRect = New Rectangle(DSZ_ImgRect.X * Scale, DSZ_ImgRect.Y * Scale,
                                         DSZ_ImgRect.Width * Scale, DSZ_ImgRect.Height * Scale)
                NewDispSet.Size = drawRect.Size
                NewDispSet.ImageSize = drawRect.Size
                NewDispSet.ImageScale = Scale

                ' The negative offset moves the image rectangle's top-left corner to the drawing
                ' origin, so that region of the layout is what lands in dstRect.
                NewDispSet.ImageOffset = New Point(-drawRect.X, -drawRect.Y)

                Dim LSI As New LayerSetItem_Dousenzu
                StartUp.MSP.DSZ.Layout.PrintPaint(gr, LSI, NewDispSet, dstRect, Scale)
        End Select
        ' ResetTransform clears any transform the layout left on gr. Outside preview, the origin
        ' is then shifted back by the hard margins for any drawing that follows on this page.
        gr.ResetTransform()
        If IsPreview = False Then
            gr.TranslateTransform(-HardMarginX, -HardMarginY)
        End If
    End Sub
End Class
