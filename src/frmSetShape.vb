''' <summary>
''' Lets the user set the font, border and background colors, each held as the BackColor of its
''' picture box, through a color dialog or by Ctrl-dragging to sample a screen pixel.
''' </summary>
Public Class frmSetShape

    ''' <summary> 色ボタンクリック時に色選択ダイアログを表示し、色設定を行う </summary>
    Private Sub picFontColor_Click(sender As Object, e As EventArgs) Handles picFontColor.Click, picBorderColor.Click, picBackgroundColor.Click

        Dim picSender As PictureBox = CType(sender, PictureBox)
        ' The dialog starts on the current color, and on Cancel the color is left as it was.
        ColorDialog1.Color = picSender.BackColor
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            picSender.BackColor = ColorDialog1.Color
        End If

    End Sub

    ''' <summary> Ctrlキー押下中は、マウスカーソル蛍光ペン化により色取得を行い、色設定を行う </summary>
    Private Sub pic_MouseMove(sender As Object, e As MouseEventArgs) Handles picFontColor.MouseMove, picBorderColor.MouseMove, picBackgroundColor.MouseMove
        Dim picSender = CType(sender, PictureBox)
        If e.Button = MouseButtons.Left AndAlso (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            ' Sampling needs a screen point, and since the held button keeps mouse capture,
            ' dragging past the box samples any pixel on screen.
            Dim stPt As Point = picSender.PointToScreen(e.Location)
            picSender.BackColor = General_Graphics.GetPixelColor(stPt)
        End If
    End Sub
End Class
