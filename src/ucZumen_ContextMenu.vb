' Keeps the floor-image visibility check mark in step with the current layout each time the image
' item context menu opens.
Imports System.ComponentModel

Public Class ucZumen_ContextMenu

    Private Sub cmnuSetFloorInfo_Copy_Click(sender As Object, e As EventArgs) Handles cmnuSetFloorInfo_Copy.Click
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click

    End Sub

    Private Sub ucZumen_ContextMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub ContextMenu_ImageItem_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenu_ImageItem.Opening
        ' With no layout loaded, the check mark keeps its previous state.
        If Not IsNothing(StartUp.MSP.DSZ.Layout) Then
            ' A checked item means the floor image is hidden.
            cmnuFloorIsInvisible.Checked = Not StartUp.MSP.DSZ.Layout.FloorImgSet.IsVisible
        End If
    End Sub
End Class
