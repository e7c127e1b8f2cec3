''' <summary>
''' Shows the system question icon in a picture box, drawing it in that box's Paint handler and
''' forcing a repaint when the form loads or the box changes size.
''' </summary>
Public Class frmSaveAlartDialog
    Private Sub picSystemIcon_Click(sender As Object, e As EventArgs) Handles picSystemIcon.Click

    End Sub

    Private Sub picSystemIcon_Paint(sender As Object, e As PaintEventArgs) Handles picSystemIcon.Paint
        ' The icon is drawn at its own size from the top-left corner, not scaled to the box.
        e.Graphics.DrawIcon(System.Drawing.SystemIcons.Question, 0, 0)
    End Sub

    Private Sub frmClosingDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        picSystemIcon.Refresh()
    End Sub

    Private Sub picSystemIcon_SizeChanged(sender As Object, e As EventArgs) Handles picSystemIcon.SizeChanged
        ' Refresh repaints at once, so the Paint handler redraws the icon after resizing.
        picSystemIcon.Refresh()
    End Sub

    Private Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click

    End Sub
End Class
