''' <summary>
''' Shows one line definition as a clickable item. On paint it looks up DousenDefineID in the
''' kondate table and then in the shokuzai table, and draws a sample line with an arrowhead and the
''' entry's name centered above it. The item highlights on hover, a click raises ItemClick, and
''' SetParent places the item in a parent item's child panel and adds its height to that item's
''' ExpandHeight.
''' </summary>
Public Class ucToolContents_DousenItem
    Public Property DousenDefineID As String
    Public Event ItemClick(sender As Object, e As EventArgs)

    Private _ParentToolItem As ucToolItem

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' Each call adds this control's height to the parent's ExpandHeight, so it is called once per
    ''' item.
    ''' </summary>
    Public Sub SetParent(ParentToolItem As ucToolItem)
        _ParentToolItem = ParentToolItem

        Me.Parent = ParentToolItem.pnlChildren
        Me.Visible = True

        '子
        ParentToolItem.ExpandHeight += Me.Height


    End Sub

    Private Sub ucToolContents_DousenItem_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub
    Private Sub ucToolContents_DousenItem_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        ' Hover shows the system highlight color; MouseLeave puts back a fixed light gray.
        Me.BackColor = Color.FromName("Highlight")

    End Sub
    Private Sub ucToolContents_DousenItem_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave

        Me.BackColor = Color.FromArgb(228, 228, 228)

    End Sub
    Private Sub ucToolContents_DousenItem_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' The sample drawing is sized from the control's own dimensions, so it is repainted
        ' whenever the size changes.
        Me.Refresh()
    End Sub

    Private Sub ucToolContents_DousenItem_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

    End Sub

    Private Sub ucToolContents_DousenItem_Click(sender As Object, e As EventArgs) Handles Me.Click
        RaiseEvent ItemClick(Me, e)

    End Sub

    Private Sub ucToolContents_DousenItem_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias


        ' The kondate table is searched first; if the ID is not found there, the shokuzai table
        ' below is searched, and if neither has it only the background is painted.
        Dim dr As DataRow = StartUp.MSP.DSZ.DousenDefine_Kondate.DT_DsnKondate.Rows.Find(DousenDefineID)
        If Not IsNothing(dr) Then


            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            Dim f As New Font(Me.Font.Name, 9)

            Dim Kondate As String = dr.Item("Kondate").ToString
            ' Val reads the leading number and gives 0 for non-numeric text, so a bad width value
            ' yields a zero-width pen.
            Dim LineWidth As Single = CSng(Val(dr.Item("Kondate_LineWidth").ToString))
            Dim LineColor As String = dr.Item("Kondate_LineColor").ToString
            Dim LineStyle As String = dr.Item("Kondate_LineStyle").ToString

            Dim p As New Pen(General_Graphics.GetColor_fromHexColor(LineColor), LineWidth)

            ' The stored style names map to Solid, Dash or DashDotDot; any other value falls back
            ' to a solid line.
            Select Case LineStyle
                Case "実線"
                    p.DashStyle = Drawing2D.DashStyle.Solid
                Case "破線"
                    p.DashStyle = Drawing2D.DashStyle.Dash
                Case "二点鎖線"
                    p.DashStyle = Drawing2D.DashStyle.DashDotDot
                Case Else
                    p.DashStyle = Drawing2D.DashStyle.Solid
            End Select

            ' The sample box is three times as wide as the control is high. For Height=40 and
            ' Width=200: W=112, H=24, X=44, Y=8, and the line runs at Y + 4H/5 = 27.2. A control
            ' narrower than W pushes X negative, and the ends are clipped.
            Dim W As Single = Me.Height * 3 - 8
            Dim H As Single = Me.Height - 16
            Dim X As Single = Me.Width / 2 - W / 2
            Dim Y As Single = Me.Height / 2 - H / 2

            Dim myRectF As New RectangleF(X, Y, W, H)

            Dim P2() = {New PointF(X, Y + H / 5 * 4), New PointF(X + W, Y + H / 5 * 4)}

            e.Graphics.DrawLines(p, P2)

            Call General_DrawShape.DrawArrowHead(e.Graphics, p, P2(0), P2(1), 16, 30)

            myRectF = New RectangleF(X, Y, W, H)
            e.Graphics.DrawString(Kondate, f, Brushes.Black, myRectF, sf)

            ' The pen, font and string format are made on every paint, so they are released here
            ' before the early exit.
            p.Dispose()
            f.Dispose()
            sf.Dispose()


            Exit Sub
        End If


        ' This branch is reached only when the ID is missing from the kondate table.
        dr = StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows.Find(DousenDefineID)
        If Not IsNothing(dr) Then


            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            Dim f As New Font(Me.Font.Name, 9)

            Dim Shokuzai As String = dr.Item("Shokuzai").ToString
            Dim LineWidth As Single = CSng(Val(dr.Item("Shokuzai_LineWidth").ToString))
            Dim LineColor As String = dr.Item("Shokuzai_LineColor").ToString
            Dim LineStyle As String = dr.Item("Shokuzai_LineStyle").ToString

            Dim p As New Pen(General_Graphics.GetColor_fromHexColor(LineColor), LineWidth)

            Select Case LineStyle
                Case "実線"
                    p.DashStyle = Drawing2D.DashStyle.Solid
                Case "破線"
                    p.DashStyle = Drawing2D.DashStyle.Dash
                Case "二点鎖線"
                    p.DashStyle = Drawing2D.DashStyle.DashDotDot
                Case Else
                    p.DashStyle = Drawing2D.DashStyle.Solid
            End Select

            Dim W As Single = Me.Height * 3 - 8
            Dim H As Single = Me.Height - 16
            Dim X As Single = Me.Width / 2 - W / 2
            Dim Y As Single = Me.Height / 2 - H / 2

            Dim myRectF As New RectangleF(X, Y, W, H)


            ' Cap dimensions are multiples of the pen width, so a line width of 2 gives a cap 6
            ' pen widths across, which is 12 units.
            Dim arrowWidth As Single = LineWidth + 4
            Dim arrowCap As New Drawing2D.AdjustableArrowCap(arrowWidth, arrowWidth)
            p.CustomEndCap = arrowCap

            e.Graphics.DrawLine(p, X, Y + H / 5 * 4, X + W, Y + H / 5 * 4)

            myRectF = New RectangleF(X, Y, W, H)
            e.Graphics.DrawString(Shokuzai, f, Brushes.Black, myRectF, sf)

            p.Dispose()
            f.Dispose()
            sf.Dispose()
            ' The cap was assigned to the pen as its end cap, and it is released together with the
            ' pen, font and format.
            arrowCap.Dispose()


        End If

    End Sub
End Class
