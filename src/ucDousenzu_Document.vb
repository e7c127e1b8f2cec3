''' <summary>
''' A drawing-surface user control that forwards mouse, key and resize input to a DousenzuLayout and
''' paints its current view. The constructor links the control and the layout both ways, so the
''' layout can reach the control through DSZ_DOC. Painting builds the picture in three steps: first
''' the floor image in screen coordinates, then the shape layer under an offset-and-scale transform,
''' then the current-action overlay with no transform. CurrentSystemMode decides which handlers act;
''' in modes other than DSZ only mouse wheel and basic mouse input are passed on. Context-menu
''' commands act on the selection held by StartUp.MSP.DSZ.Layout and redraw once after all changes.
''' </summary>
Public Class ucDousenzu_Document

    ''' <summary>
    ''' Layout that receives forwarded input and provides the view settings and images used by
    ''' Paint.
    ''' </summary>
    Private _DSZ_Layout As DousenzuLayout

    ''' <summary>
    ''' Selects which handlers act; MouseUp, PreviewKeyDown and the drawing steps in Paint only run
    ''' for SystemMode.DSZ.
    ''' </summary>
    Private _CurrentSystemMode As SystemMode

    ''' <summary>
    ''' Set after a paint error has been reported, so a repeated failure does not open a message box
    ''' on every repaint.
    ''' </summary>
    Private _PaintErrorShown As Boolean

    Public Property DSZ_Layout As DousenzuLayout
        Get
            Return _DSZ_Layout
        End Get
        Set(value As DousenzuLayout)
            _DSZ_Layout = value
        End Set
    End Property

    Public Property CurrentSystemMode As SystemMode
        Get
            Return _CurrentSystemMode
        End Get
        Set(value As SystemMode)
            _CurrentSystemMode = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the layout's DSZ_DOC back-reference, which ties one layout to this control; passing a
    ''' layout that is already shown elsewhere repoints that layout here.
    ''' </summary>
    Public Sub New(ByRef DSZ_Layout As DousenzuLayout)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _DSZ_Layout = DSZ_Layout
        _DSZ_Layout.DSZ_DOC = Me

    End Sub
    Private Sub ucZumenControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

#Region "MouseEventProcessがある場合"

    Private Sub ucZumenControl_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDoubleClick
        _DSZ_Layout.MouseDoubleClick(sender, e)
    End Sub

    Private Sub ucZumenControl_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        ' Taking focus on click makes later key presses reach PreviewKeyDown on this control.
        Me.Focus()
        _DSZ_Layout.MouseDown(sender, e)
    End Sub

    Private Sub ucZumenControl_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        _DSZ_Layout.MouseMove(sender, e)
    End Sub

    Private Sub ucZumenControl_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp

        ' Mouse up is forwarded only in drawing mode, unlike down, move and double-click, which
        ' are forwarded in every mode.
        Select Case _CurrentSystemMode

            Case SystemMode.DSZ
                '図面モードの場合

                If Not IsNothing(_DSZ_Layout) Then

                    _DSZ_Layout.MouseUp(sender, e)

                End If

        End Select

    End Sub

    Private Sub ucZumenControl_MouseWheel(sender As Object, e As MouseEventArgs) Handles MyBase.MouseWheel

        Select Case _CurrentSystemMode

            Case SystemMode.DSZ
                '図面モードの場合

                If Not IsNothing(_DSZ_Layout) Then

                    _DSZ_Layout.MouseWheel(sender, e)
                End If

            ' Outside drawing mode the wheel is still forwarded, without the null check used in
            ' the DSZ branch.
            Case Else

                _DSZ_Layout.MouseWheel(sender, e)

        End Select

    End Sub

#End Region

#Region "Paint"

    ''' <summary>
    ''' 図面を表示する
    ''' </summary>
    Private Sub ucZumenControl_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

        Try

            ' The white clear happens before the early exits, so a missing or hidden floor image
            ' leaves a blank control.
            e.Graphics.Clear(Color.White)

            '図面が表示されない場合のエラー回避条件

            If IsNothing(_DSZ_Layout) Then Exit Sub
            If IsNothing(_DSZ_Layout.FloorImgSet) Then Exit Sub
            If _DSZ_Layout.FloorImgSet.IsVisible = False Then Exit Sub

#Region "図面を描画"

            Select Case _CurrentSystemMode

                Case SystemMode.DSZ
                    '図面モードの場合

                    If IsNothing(_DSZ_Layout.DisplaySet) Then Exit Sub

                    Dim RectImage As Rectangle

                    RectImage = _DSZ_Layout.GetPaintDisplayImageRect()

                    '背景のフロア図を描画

                    If IsNothing(_DSZ_Layout.DisplaySet.IMG) = False Then
                        e.Graphics.DrawImage(_DSZ_Layout.DisplaySet.IMG, RectImage)
                    End If

                    ' Translate then scale in the default prepend order maps a layer point p to
                    ' p*Scale+Offset; for example, Offset (100,50), Scale 2 and point (10,10) give
                    ' (120,70).
                    e.Graphics.TranslateTransform(_DSZ_Layout.DisplaySet.Offset.X, _DSZ_Layout.DisplaySet.Offset.Y)
                    e.Graphics.ScaleTransform(_DSZ_Layout.DisplaySet.Scale, _DSZ_Layout.DisplaySet.Scale)

                    'Shapeレイヤーの図形を描画

                    If IsNothing(StartUp.MSP.DSZ.Layout.IMG) = False Then
                        e.Graphics.DrawImage(StartUp.MSP.DSZ.Layout.IMG, StartUp.MSP.DSZ.Layout.ImgCoordinatesRect)
                    End If

                    ' The overlay is drawn with no transform applied, so it uses the raw control
                    ' coordinates.
                    e.Graphics.ResetTransform()

                    '選択中の図形の外周などを描画

                    StartUp.MSP.DSZ.Layout.Paint_CurrentAction(e.Graphics)

            End Select

#End Region

            ' Only a paint that reaches this line re-arms the error message; early Exit Sub paths
            ' leave the flag as it was.
            _PaintErrorShown = False

        Catch ex As Exception
            ' Errors are not rethrown, so a failing paint does not escape the handler. The message
            ' box is shown once, and again only after a paint has completed without error.
            GC.Collect()
            If Not _PaintErrorShown Then
                _PaintErrorShown = True
                MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' キー入力を図面レイアウトへ渡す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ucZumenControl_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles MyBase.PreviewKeyDown

        Select Case _CurrentSystemMode

            Case SystemMode.DSZ
                '図面モードの場合

                If Not IsNothing(_DSZ_Layout) Then

                    _DSZ_Layout.PreviewKeyDown(sender, e)

                End If

        End Select

    End Sub

    ''' <summary>
    ''' リサイズ時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ucZumenControl_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged

        If IsNothing(_DSZ_Layout) Then Exit Sub
        If IsNothing(_DSZ_Layout.DisplaySet) Then Exit Sub

        ' DisplayRectangle is the client area minus padding, so the view size follows the usable
        ' drawing area.
        _DSZ_Layout.DisplaySet.Size = DisplayRectangle.Size
        ' The redraw is skipped until a floor image set exists, while the size is still stored for
        ' later use.
        If IsNothing(_DSZ_Layout.FloorImgSet) = False Then
            _DSZ_Layout.RefreshDousenzu()
        End If

    End Sub

    ''' <summary>
    ''' マウスがコントロール領域外に移動した際に発生するイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ucZumen_Document_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave

    End Sub
#End Region

#Region "コンテクストメニュー_Control"

    Private Sub timUpdate_Tick(sender As Object, e As EventArgs) Handles timUpdate.Tick

        ' Ticks are 100 ns units, so dividing by 10000 gives milliseconds; for example, 2,500,000
        ' ticks since the last wheel event is 250 ms, and with a limit of 200 ms the view
        ' refreshes and the timer stops.
        If CLng((Now.Ticks - _DSZ_Layout.DisplaySet.LastMouseWheelDate.Ticks) / 10000) > _DSZ_Layout.DisplaySet.MouseWheelUpdateMillSecond Then

            _DSZ_Layout.RefreshDousenzu()

            timUpdate.Enabled = False

        End If

    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

        ' All four commands act on the current selection, so they are enabled only when it has at
        ' least one entry.
        If StartUp.MSP.DSZ.Layout.ArySelectionSet.Length > 0 Then
            tsmnuBringToFlont.Enabled = True
            tsmnuSendToBack.Enabled = True
            tsmnuCopy.Enabled = True
            tsmnuDelete.Enabled = True
        Else
            tsmnuBringToFlont.Enabled = False
            tsmnuSendToBack.Enabled = False
            tsmnuCopy.Enabled = False
            tsmnuDelete.Enabled = False
        End If

    End Sub

    Private Sub tsmnuBringToFlont_Click(sender As Object, e As EventArgs) Handles tsmnuBringToFlont.Click

        Dim sel As DousenzuLayout.SelectionSet
        For Each sel In StartUp.MSP.DSZ.Layout.ArySelectionSet

            ' The source table of each selected row decides which store handles it: Shape rows are
            ' keyed by Shape_ID and Dousen rows by ID, and rows from any other table are skipped.
            Select Case sel.DR.Table.TableName

                Case "Shape"

                    StartUp.MSP.DSZ.Shape.BringToFlont(sel.DR.Item("Shape_ID").ToString)

                Case "Dousen"

                    StartUp.MSP.DSZ.Dousen.BringToFlont(sel.DR.Item("ID").ToString)

            End Select

        Next

        ' The redraw runs once after the whole selection has been reordered, not once per item.
        StartUp.MSP.DSZ.Layout.RefreshDousenzu()

    End Sub

    Private Sub tsmnuSendToBack_Click(sender As Object, e As EventArgs) Handles tsmnuSendToBack.Click

        Dim sel As DousenzuLayout.SelectionSet
        For Each sel In StartUp.MSP.DSZ.Layout.ArySelectionSet

            Select Case sel.DR.Table.TableName

                Case "Shape"

                    StartUp.MSP.DSZ.Shape.SendToBack(sel.DR.Item("Shape_ID").ToString)

                Case "Dousen"

                    StartUp.MSP.DSZ.Dousen.SendToBack(sel.DR.Item("ID").ToString)

            End Select

        Next

        StartUp.MSP.DSZ.Layout.RefreshDousenzu()

    End Sub

    Private Sub tsmnuCopy_Click(sender As Object, e As EventArgs) Handles tsmnuCopy.Click

        ' The new selection has the same length as the old one; entries from other tables are
        ' carried over unchanged.
        Dim buffSet(StartUp.MSP.DSZ.Layout.ArySelectionSet.Length - 1) As DousenzuLayout.SelectionSet
        Dim sel As DousenzuLayout.SelectionSet

        Dim drCopyline As DataRow

        For icntr As Integer = 0 To StartUp.MSP.DSZ.Layout.ArySelectionSet.Length - 1

            sel = StartUp.MSP.DSZ.Layout.ArySelectionSet(icntr)

            Select Case sel.DR.Table.TableName

                Case "Shape"

                    ' Each shape is copied 20 units right and down, and the selection entry is
                    ' pointed at the copy, so the copies become the selection.
                    drCopyline = StartUp.MSP.DSZ.Shape.CopyShape(sel.DR, New SizeF(20, 20))
                    sel.DR = drCopyline
                    sel.Index = drCopyline.Table.Rows.IndexOf(drCopyline)

                Case "Dousen"

                    ' 動線も図形と同じく 20 ずらして複製し、複製を選択する
                    Dim CopyDousenID As String = ""
                    StartUp.MSP.DSZ.Dousen.CopyDousen(sel.DR.Item("ID").ToString, CopyDousenID)
                    ' Rows.Find looks up the copy by primary key, using the ID that CopyDousen
                    ' left in CopyDousenID.
                    drCopyline = StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows.Find(CopyDousenID)
                    StartUp.MSP.DSZ.Dousen.MoveDousen(drCopyline, New SizeF(20, 20))
                    sel.DR = drCopyline
                    sel.Index = drCopyline.Table.Rows.IndexOf(drCopyline)

            End Select

            buffSet(icntr) = sel

        Next

        StartUp.MSP.DSZ.Layout.ArySelectionSet = buffSet

        ' Grip points are rebuilt for the copies before the redraw, so handles appear on the new
        ' items rather than on the originals.
        StartUp.MSP.DSZ.Layout.SetSelectionGripPoints(StartUp.MSP.DSZ.Layout.ArySelectionSet, StartUp.MSP.DSZ.Layout.DisplaySet)

        StartUp.MSP.DSZ.Layout.RefreshDousenzu()

    End Sub

    Private Sub tsmnuDelete_Click(sender As Object, e As EventArgs) Handles tsmnuDelete.Click
        StartUp.MSP.DSZ.Layout.DeleteSelectionItem()
        StartUp.MSP.DSZ.Layout.RefreshDousenzu()
    End Sub

#End Region

End Class
