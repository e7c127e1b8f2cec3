''' <summary>
''' User control that draws one Kuiki, chosen by KuikiDefineID, inside a ucToolItem's child panel.
''' It turns the highlight colour on hover and reports clicks through ItemClick. SetParent must be
''' called to attach and show it, and painting hands a box centred in the control to
''' MSP.KTH.Layout.PaintKuiki.
''' </summary>
Public Class ucToolContents_KuikiItem

    Public Property KuikiDefineID As String

    Public Event ItemClick(sender As Object, e As EventArgs)

    Public Event ItemMouseEnter(sender As Object, e As EventArgs)

    Public Event ItemMouseLeave(sender As Object, e As EventArgs)

    Private _ParentToolItem As ucToolItem

    ''' <summary>
    ''' Moves the control into the parent's pnlChildren, shows it and adds its height to the
    ''' parent's ExpandHeight. Calling it again adds the height a second time.
    ''' </summary>
    Public Sub SetParent(ParentToolItem As ucToolItem)
        _ParentToolItem = ParentToolItem
        Me.Parent = ParentToolItem.pnlChildren
        Me.Visible = True
        ParentToolItem.ExpandHeight += Me.Height

    End Sub
    Private Sub ucToolContents_KuikiItem_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub ucToolContents_KuikiItem_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' The box is three heights minus 8 wide and 8 pixels in from top and bottom, centred:
        ' Width 200 and Height 40 give 112 by 24 at 44, 8.
        Dim ObjWidth As Single = Me.Height * 3 - 8
        Dim ObjHeight As Single = Me.Height - 16
        Dim fx As Single = Me.Width / 2 - ObjWidth / 2
        Dim fy As Single = Me.Height / 2 - ObjHeight / 2
        MSP.KTH.Layout.PaintKuiki(e.Graphics, _KuikiDefineID, fx, fy, ObjWidth, ObjHeight, True)

    End Sub

    Private Sub ucToolContents_KuikiItem_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        Me.BackColor = Color.FromName("Highlight")

    End Sub

    Private Sub ucToolContents_KuikiItem_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        Me.BackColor = Color.FromArgb(228, 228, 228)
    End Sub

    Private Sub ucToolContents_KuikiItem_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Repaints at once so the centred box is recomputed for the new size.
        Me.Refresh()
    End Sub

    Private Sub ucToolContents_KuikiItem_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

    End Sub

    Private Sub ucToolContents_KuikiItem_Click(sender As Object, e As EventArgs) Handles Me.Click
        ' This item is the sender, so a shared handler can read its KuikiDefineID.
        RaiseEvent ItemClick(Me, e)
    End Sub
End Class
