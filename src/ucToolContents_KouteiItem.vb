''' <summary>
''' Draws a clickable sample of a process item in the tool panel: a white box with the label "工程"
''' and a black arrow, and raises ItemClick when clicked. The paint geometry depends on the
''' control's size, which is why a size change forces a repaint. Mouse enter and leave swap the
''' background between the highlight color and light gray.
''' </summary>
Public Class ucToolContents_KouteiItem
    Public Event ItemClick(sender As Object, e As EventArgs)
    Private _ParentToolItem As ucToolItem

    Public Sub SetParent(ParentToolItem As ucToolItem)
        '' ボタンを追加する
        _ParentToolItem = ParentToolItem

        Me.Parent = ParentToolItem.pnlChildren

        Me.Visible = True
        ParentToolItem.ExpandHeight += Me.Height
    End Sub

    Private Sub ucToolContents_KouteiItem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub ucToolContents_KouteiItem_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        ' The box starts 24 px from the left and 8 px from the top but is narrowed by four times
        ' the horizontal padding, leaving 72 px on the right; e.g. a 300×40 control gives a box at
        ' (24,8) sized 204×24.
        Dim rHPadding As Single = 32 * 0.75
        Dim rVPadding As Single = 8
        Dim rWidth As Single = Me.Width - (rHPadding * 4)
        Dim rHeight As Single = Me.Height - (rVPadding * 2)
        Dim rectItem As Rectangle

        rectItem = New Rectangle(rHPadding, rVPadding, rWidth, rHeight)

        e.Graphics.FillRectangle(Brushes.White, rectItem)
        e.Graphics.DrawRectangle(Pens.Black, rectItem)

        Dim sframe As StringFormat

        sframe = New StringFormat
        sframe.Alignment = StringAlignment.Near
        sframe.LineAlignment = StringAlignment.Center

        Dim ForeBrush As New SolidBrush(Me.ForeColor)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.DrawString("工程", Me.Font, ForeBrush, 48, rectItem.Y + (rectItem.Height / 2), sframe)
        Dim PenArrow As New Pen(Brushes.Black, 3)
        ' The arrow runs from x 120 to 8 px inside the box's right edge, i.e. to Width − 80, so it
        ' is drawn only when the control is wider than 200 px; at 300 wide it ends at x 220.
        Dim startPoint As PointF = New PointF(120, rectItem.Y + (rectItem.Height / 2))
        Dim endPoint As PointF = New PointF(rectItem.X + rectItem.Width - 8, rectItem.Y + (rectItem.Height / 2))
        If startPoint.X < endPoint.X Then
            e.Graphics.DrawLine(PenArrow, startPoint, endPoint)

            '' 矢印の頭を描く
            General_DrawShape.DrawArrowHead(e.Graphics, PenArrow, startPoint, endPoint, 16, 30)
        End If
        ' The StringFormat, brush and pen are created on every paint and released here.
        sframe.Dispose()
        sframe = Nothing

        ForeBrush.Dispose()
        ForeBrush = Nothing


        PenArrow.Dispose()
        PenArrow = Nothing
    End Sub

    Private Sub ucToolContents_KouteiItem_MouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter
        Me.BackColor = Color.FromName("Highlight")
    End Sub

    Private Sub ucToolContents_KouteiItem_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave
        Me.BackColor = Color.FromArgb(228, 228, 228)
    End Sub

    Private Sub ucToolContents_KouteiItem_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        ' Refresh repaints at once so the box and arrow follow the new size.
        Me.Refresh()
    End Sub

    Private Sub ucToolContents_KouteiItem_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
    End Sub

    Private Sub ucToolContents_KouteiItem_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        ' Reraises the click as ItemClick with this control as the sender.
        RaiseEvent ItemClick(Me, e)
    End Sub
End Class
