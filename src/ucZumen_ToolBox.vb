' Provides a toolbox with one collapsible group holding four tool items: pointer, move, zoom in
' and zoom out. Clicking an item calls its SetTool_ method, which switches the shared layout at
' StartUp.MSP.DSZ.Layout to that control mode and refreshes the cursor on StartUp.MSP.ucDSZ_DOC.
' Focus then moves to the clicked item. Key presses on any item are passed straight to that same
' layout, so keyboard handling keeps working while a tool button has focus.
Imports System.Windows.Forms.ComponentModel.Com2Interop

Public Class ucZumen_ToolBox
    Inherits ucToolBox_Base

    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        LoadLanguage()
    End Sub

    Public Sub LoadLanguage()
    End Sub

    Private Sub ucZumen_ToolBox_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The four items are added in this sequence. SetToolBoxSize runs last, so it works from
        ' the group after all items are added and Expand is set to False.
        ucTool_Zumen.Dock = DockStyle.Top
        ucTool_Zumen.AddToolItem(ucTool_Pointer)
        ucTool_Zumen.AddToolItem(ucTool_Move)
        ucTool_Zumen.AddToolItem(ucTool_ZoomIn)
        ucTool_Zumen.AddToolItem(ucTool_ZoomOut)
        ucTool_Zumen.Expand = False
        SetToolBoxSize()
    End Sub

    '　ポインター
    Private Sub ucTool_Pointer_Load(sender As Object, e As EventArgs) Handles ucTool_Pointer.Load

    End Sub

    ''' <summary>
    ''' Passes the key to the layout so its key handling still applies while this tool item holds
    ''' focus.
    ''' </summary>
    Private Sub ucTool_Pointer_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ucTool_Pointer.PreviewKeyDown
        With StartUp.MSP.DSZ.Layout
            .PreviewKeyDown(sender, e)
        End With
    End Sub

    Private Sub ucTool_Pointer_ItemClick(sender As Object, e As EventArgs) Handles ucTool_Pointer.ItemClick
        ' The mode is set before Focus, so the item receiving focus already has its mode in
        ' effect.
        SetTool_Pointer()
        ucTool_Pointer.Focus()
    End Sub

    ''' <summary>
    ''' Being public, this can switch the tool from outside a click, with no change of focus.
    ''' </summary>
    Public Sub SetTool_Pointer()
        With StartUp.MSP.DSZ.Layout
            .ActiveControlMode = DousenzuLayout.ControlMode.Pointer
            ' Sets both fields to the same mode, so the last mode matches the active one.
            .LastControlMode = .ActiveControlMode
            ' Called after both assignments, so the cursor is refreshed only once the mode has
            ' changed.
            .SetCursor(StartUp.MSP.ucDSZ_DOC)
        End With
    End Sub

    '　移動
    Private Sub ucTool_Move_Load(sender As Object, e As EventArgs) Handles ucTool_Move.Load

    End Sub

    ''' <summary>
    ''' Forwards keys to the layout, as for the pointer item.
    ''' </summary>
    Private Sub ucTool_Move_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ucTool_Move.PreviewKeyDown
        With StartUp.MSP.DSZ.Layout
            .PreviewKeyDown(sender, e)
        End With
    End Sub

    Private Sub ucTool_Move_ItemClick(sender As Object, e As EventArgs) Handles ucTool_Move.ItemClick
        SetTool_Move()
        ucTool_Move.Focus()
    End Sub

    Public Sub SetTool_Move()
        With StartUp.MSP.DSZ.Layout
            ' Same sequence as SetTool_Pointer, but for Move mode.
            .ActiveControlMode = DousenzuLayout.ControlMode.Move
            .LastControlMode = .ActiveControlMode
            .SetCursor(StartUp.MSP.ucDSZ_DOC)
        End With
    End Sub

    '　ズームイン
    Private Sub ucTool_ZoomIn_Load(sender As Object, e As EventArgs) Handles ucTool_ZoomIn.Load

    End Sub

    Private Sub ucTool_ZoomIn_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ucTool_ZoomIn.PreviewKeyDown
        With StartUp.MSP.DSZ.Layout
            .PreviewKeyDown(sender, e)
        End With
    End Sub

    Private Sub ucTool_ZoomIn_ItemClick(sender As Object, e As EventArgs) Handles ucTool_ZoomIn.ItemClick
        SetTool_ZoomIn()
        ucTool_ZoomIn.Focus()
    End Sub

    Public Sub SetTool_ZoomIn()
        With StartUp.MSP.DSZ.Layout
            ' Same sequence, but for ZoomIn mode.
            .ActiveControlMode = DousenzuLayout.ControlMode.ZoomIn
            .LastControlMode = .ActiveControlMode
            .SetCursor(StartUp.MSP.ucDSZ_DOC)
        End With
    End Sub

    '　ズームアウト
    Private Sub ucTool_ZoomOut_Load(sender As Object, e As EventArgs) Handles ucTool_ZoomOut.Load

    End Sub

    Private Sub ucTool_ZoomOut_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ucTool_ZoomOut.PreviewKeyDown
        With StartUp.MSP.DSZ.Layout
            .PreviewKeyDown(sender, e)
        End With
    End Sub

    Private Sub ucTool_ZoomOut_ItemClick(sender As Object, e As EventArgs) Handles ucTool_ZoomOut.ItemClick
        SetTool_ZoomOut()
        ucTool_ZoomOut.Focus()
    End Sub

    Public Sub SetTool_ZoomOut()
        With StartUp.MSP.DSZ.Layout
            ' Same sequence, but for ZoomOut mode.
            .ActiveControlMode = DousenzuLayout.ControlMode.ZoomOut
            .LastControlMode = .ActiveControlMode
            .SetCursor(StartUp.MSP.ucDSZ_DOC)
        End With
    End Sub


End Class
