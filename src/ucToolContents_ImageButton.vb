''' <summary>
''' Offers four shape buttons (rectangle, ellipse, half-ellipse rectangle, rounded rectangle) that
''' switch the drawing layout into the matching shape-placement mode. Each click sets
''' ActiveControlMode, mirrors it into LastControlMode, updates the cursor over the document control
''' and moves focus to this control. SetParent docks it into a ucToolItem's child panel and grows
''' that item's expanded height.
''' </summary>
Public Class ucToolContents_ImageButton

    Private _ParentToolItem As ucToolItem
    Public Sub SetParent(ParentToolItem As ucToolItem)
        '' ボタンを追加する
        _ParentToolItem = ParentToolItem

        Me.Parent = ParentToolItem.pnlChildren

        Me.Visible = True
        ParentToolItem.ExpandHeight += Me.Height
    End Sub


    Private Sub btnRectangle_Click(sender As Object, e As EventArgs) Handles btnRectangle.Click
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.ShapeRectangle
        ' Mirroring the mode into LastControlMode keeps the two equal right after a button press.
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        ' SetCursor runs after the mode change so the cursor over ucDSZ_DOC reflects the new mode.
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
        Me.Focus()
    End Sub

    Private Sub btnEllipse_Click(sender As Object, e As EventArgs) Handles btnEllipse.Click
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.ShapeEllipse
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
        Me.Focus()
    End Sub

    Private Sub btnHalfEllipseRectangle_Click(sender As Object, e As EventArgs) Handles btnHalfEllipseRectangle.Click
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.ShapeHalfEllipseRectangle
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
        Me.Focus()
    End Sub

    Private Sub btnRoundedRectangle_Click(sender As Object, e As EventArgs) Handles btnRoundedRectangle.Click
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.ShapeRoundedRectangle
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
        Me.Focus()
    End Sub
End Class
