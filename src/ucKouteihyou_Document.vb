' A user control that paints the layout and forwards mouse and key input to its KouteihyouLayout.
' The constructor and the layout refer to each other. Painting goes in three stages: the display
' image in screen space, the layout image under the view's offset and scale, then the
' current-action overlay back in screen space. A resize pushes the new client size into DisplaySet
' and triggers a refresh.
Partial Public Class ucKouteihyou_Document

    Public Property KTH_Layout As KouteihyouLayout
        Get
            Return _KTH_Layout
        End Get
        Set(value As KouteihyouLayout)
            _KTH_Layout = value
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

    Private _KTH_Layout As KouteihyouLayout
    Private _CurrentSystemMode As SystemMode
    Private _PaintErrorShown As Boolean

    ''' <summary>
    ''' New
    ''' </summary>
    Public Sub New(ByRef KTH_Layout As KouteihyouLayout)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me._KTH_Layout = KTH_Layout
        ' The layout keeps this control as KTH_DOC, so both objects refer to each other. A Nothing
        ' layout fails here.
        _KTH_Layout.KTH_DOC = Me
    End Sub

    Private Sub ucZumenControl_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub ucZumenControl_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDoubleClick
        _KTH_Layout.MouseDoubleClick(sender, e)
    End Sub

    Private Sub ucZumenControl_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Down and move events are forwarded in every mode without a Nothing check, unlike up,
        ' wheel and key events.
        _KTH_Layout.MouseDown(sender, e)
    End Sub

    Private Sub ucZumenControl_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        _KTH_Layout.MouseMove(sender, e)
    End Sub

    Private Sub ucZumenControl_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        ' Releases are passed on only in KTH mode with a layout present; in other modes they are
        ' dropped.
        Select Case Me._CurrentSystemMode
            Case SystemMode.KTH
                If Not IsNothing(_KTH_Layout) Then
                    _KTH_Layout.MouseUp(sender, e)
                End If

        End Select

    End Sub

    Private Sub ucZumenControl_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        Select Case Me._CurrentSystemMode
            Case SystemMode.KTH
                If Not IsNothing(_KTH_Layout) Then
                    _KTH_Layout.MouseWheel(sender, e)
                End If

            ' Outside KTH mode the wheel is still forwarded, but without the Nothing check.
            Case Else
                _KTH_Layout.MouseWheel(sender, e)
        End Select

    End Sub


    Private Sub ucZumenControl_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        'スレッドが止まり、強制的にリセット、再描画することがある

        Try
            ' The control is cleared first, so every early exit below leaves a white surface.
            e.Graphics.Clear(Color.White)

            If IsNothing(_KTH_Layout) Then Exit Sub
            If IsNothing(MSP.KTH.HinagataInfo) Then Exit Sub

            ' Only KTH mode draws content; other modes stay blank.
            If Me._CurrentSystemMode = SystemMode.KTH Then
                If Not IsNothing(_KTH_Layout.DisplaySet) Then

                    Dim RectAngle As Rectangle = _KTH_Layout.GetPaintDisplayImageRect

                    If IsNothing(_KTH_Layout.DisplaySet.IMG) = False Then

                        e.Graphics.DrawImage(_KTH_Layout.DisplaySet.IMG, RectAngle)

                    End If

                    ' GDI+ prepends by default, so the scale acts first and a layout point p lands
                    ' at p*Scale+Offset. For example, with Scale 2 and Offset (10,5), point (3,4)
                    ' lands at (16,13).
                    e.Graphics.TranslateTransform(_KTH_Layout.DisplaySet.Offset.X,
                        _KTH_Layout.DisplaySet.Offset.Y)

                    e.Graphics.ScaleTransform(_KTH_Layout.DisplaySet.Scale,
                                              _KTH_Layout.DisplaySet.Scale)


                    If IsNothing(MSP.KTH.Layout.IMG) = False Then
                        e.Graphics.DrawImage(MSP.KTH.Layout.IMG, MSP.KTH.Layout.ImgCoordinatesRect)

                    End If

                    ' The transform is cleared so that Paint_CurrentAction draws in plain control
                    ' pixels.
                    e.Graphics.ResetTransform()

                    MSP.KTH.Layout.Paint_CurrentAction(e.Graphics)

                End If

            End If

            ' A paint that finishes without error allows the next failure to show a message again.
            _PaintErrorShown = False

        Catch ex As Exception
            ' Exceptions are not rethrown, so a failing paint does not leave the handler. The
            ' message box is shown once, and again only after a paint has completed without error.
            GC.Collect()
            If Not _PaintErrorShown Then
                _PaintErrorShown = True
                MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End Try

    End Sub
    Private Sub ucZumenControl_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles MyBase.PreviewKeyDown
        Select Case Me._CurrentSystemMode
            Case SystemMode.KTH
                If Not IsNothing(_KTH_Layout) Then
                    _KTH_Layout.PreviewKeyDown(sender, e)
                End If

        End Select

    End Sub

    Private Sub ucZumenControl_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        'ウィンドウサイズ変更時にディスプレイセッティングオブジェクトのサイズもセットする
        If IsNothing(_KTH_Layout) = False Then
            If IsNothing(_KTH_Layout.DisplaySet) = False Then
                ' DisplayRectangle excludes borders, so the stored size is the drawable area.
                _KTH_Layout.DisplaySet.Size = Me.DisplayRectangle.Size

                ' The refresh waits for HinagataInfo, the same precondition Paint checks.
                If IsNothing(MSP.KTH.HinagataInfo) = False Then
                    _KTH_Layout.RefreshKouteihyou()
                End If

            End If
        End If

    End Sub

    Private Sub ucZumen_Document_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave
    End Sub

End Class
