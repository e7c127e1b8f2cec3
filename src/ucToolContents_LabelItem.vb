''' <summary>
''' User control that draws one label, chosen by LabelDefineID, inside a ucToolItem's child panel.
''' It highlights while the mouse is over it and reports clicks through ItemClick with itself as
''' sender. SetParent must be called before it is shown. Painting sizes a box from the control's
''' height, centres it and passes it to MSP.KTH.Layout.PaintLabel.
''' </summary>
Public Class ucToolContents_LabelItem

    Public Property LabelDefineID As String

    Private _ParentToolItem As ucToolItem

    ''' <summary>
    ''' Adds this control's height to the parent's ExpandHeight, once for each call.
    ''' </summary>
    Public Sub SetParent(ParentToolItem As ucToolItem)
        _ParentToolItem = ParentToolItem
        Me.Parent = ParentToolItem.pnlChildren
        Me.Visible = True
        ParentToolItem.ExpandHeight += Me.Height
    End Sub
    Public Event ItemClick(sender As Object, e As EventArgs)

    Public Event ItemMouseEnter(sender As Object, e As EventArgs)

    Public Event ItemMouseLeave(sender As Object, e As EventArgs)

    Private Sub ucToolContents_LabelItem_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub ucToolContents_LabelItem_Click(sender As Object, e As EventArgs) Handles Me.Click
        RaiseEvent ItemClick(Me, e)
    End Sub

    Private Sub ucToolContents_LabelItem_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Same box rule as the Kuiki item: a 40-pixel-high, 200-wide control gives a 112 by 24 box
        ' at 44, 8. Heights under 16 make ObjHeight negative.
        Dim ObjWidth As Single = Me.Height * 3 - 8
        Dim ObjHeight As Single = Me.Height - 16
        Dim fx As Single = Me.Width / 2 - ObjWidth / 2
        Dim fy As Single = Me.Height / 2 - ObjHeight / 2
        MSP.KTH.Layout.PaintLabel(e.Graphics, LabelDefineID, fx, fy, ObjWidth, ObjHeight)

    End Sub

    Private Sub ucToolContents_LabelItem_ItemMouseEnter(sender As Object, e As EventArgs) Handles Me.ItemMouseEnter
        Me.BackColor = Color.FromName("Highlight")
        Me.ForeColor = Color.FromName("HighlightText")

    End Sub

    Private Sub ucToolContents_LabelItem_ItemMouseLeave(sender As Object, e As EventArgs) Handles Me.ItemMouseLeave
        Me.BackColor = Color.FromName("Control")
        Me.ForeColor = Color.Black
    End Sub

    Private Sub ucToolContents_LabelItem_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        Me.BackColor = Color.FromName("Highlight")
    End Sub

    Private Sub ucToolContents_LabelItem_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        ' Restores a fixed light grey rather than the Control system colour.
        Me.BackColor = Color.FromArgb(228, 228, 228)
    End Sub
End Class
