''' <summary>
''' Tool panel content with one button that picks an image file, loads it into MSP.DSZ.FloorImgSet
''' and redraws MSP.DSZ.Layout. SetParent attaches it to a ucToolItem.
''' </summary>
Public Class ucToolContents_OpenFloorImage

    Private _ButtonText As String
    Private _ParentToolItem As ucToolItem


    Private Sub ucToolContents_Load(sender As Object, e As EventArgs) Handles Me.Load


    End Sub

    Public Sub SetParent(ParentToolItem As ucToolItem)
        _ParentToolItem = ParentToolItem
        Me.Parent = ParentToolItem.pnlChildren
        Me.Visible = True
        ParentToolItem.ExpandHeight += Me.Height
    End Sub


    Private Sub btnOpenFileDialog_Click(sender As Object, e As EventArgs) Handles btnOpenFileDialog.Click
        ' Cancelling leaves everything unchanged. On OK, the path is set first because LoadImage
        ' reads it, and the refresh comes last so the new image is drawn.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            MSP.DSZ.FloorImgSet.FilePath = OpenFileDialog1.FileName

            MSP.DSZ.FloorImgSet.LoadImage()

            MSP.DSZ.Layout.RefreshDousenzu()


        End If


    End Sub

End Class
