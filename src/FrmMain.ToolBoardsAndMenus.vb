' Builds the main window's tool boards by nesting tool items and tool contents inside them, and
' routes key presses from their controls to whichever layout, KTH or DSZ, matches the current
' system mode. The label and dousen boards are rebuilt from definition DataTables, so they can be
' refreshed after the definitions change. Clicking a board item or toolbar button sets the
' layout's ActiveControlMode, copies it into LastControlMode and updates the cursor on that
' layout's document control. SetDousenDefine runs the dousen definition dialog: it copies the
' Kondate and Shokuzai tables into grids and, on OK, rebuilds both tables from the grids before
' rebuilding the board. File, view and info menu handlers and the close-time temp directory
' cleanup follow.
Imports System.ComponentModel
Imports System.IO

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "初期化処理"

    ''' <summary>
    ''' Each board and each item nested in it gets ucTool_PreviewKeyDown, so keys pressed while a
    ''' board control has focus reach the active layout. AddHandler here has no matching
    ''' RemoveHandler, so a second call would subscribe every one of these controls again and run
    ''' the handler twice per key.
    ''' </summary>
    Public Sub SetUcTools()
        '平面図設定ボード
        UcTool_HinagataInfo.AddToolContents(ucToolContents_HinagataInfo)
        'ラベル項目編集ボード
        UcTool_CreateKoutei.AddToolContents(ucToolContents_KouteiItem)

        AddHandler UcTool_CreateKoutei.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler ucToolContents_KouteiItem.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

        ' The label board is built by SetUcTool_LabelItems, which wires its own key handlers, so
        ' it is left out of the wiring in this method.
        SetUcTool_LabelItems()
        'エリア編集ボード
        UcTool_CreateKuiki.AddToolItem(UcTool_EditKuikiDefine)

        AddHandler UcTool_CreateKuiki.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler UcTool_EditKuikiDefine.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

        'レイアウト用フロアイメージボード
        ucTool_SetFloorImage.AddToolContents(ucToolContents_OpenFloorImage)
        '基準点設定ボード
        ucTool_SetBase.AddToolItem(ucTool_SetBaseY)
        ucTool_SetBase.AddToolItem(ucTool_SetBaseX)

        AddHandler ucTool_SetBase.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler ucTool_SetBaseY.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler ucTool_SetBaseX.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

        '動線定義
        ucTool_SetDousen.AddToolItem(ucTool_EditDousenDefine)

        AddHandler ucTool_SetDousen.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler ucTool_EditDousenDefine.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

        '動線レイアウト
        ucTool_LayoutShapes.AddToolContents(ucToolContents_ImageButton)
    End Sub

    ''' <summary>
    ''' Rebuilds the label board from DT_LabelDefine and can run again after the definitions change.
    ''' The RemoveHandler/AddHandler pairs keep exactly one subscription on the two controls that
    ''' survive each rebuild. RemoveHandler on a delegate that was never added does nothing, so the
    ''' first call is also fine.
    ''' </summary>
    Public Sub SetUcTool_LabelItems()
        UcTool_CreateLabel.RemoveTools()
        '平面図設定ボードのカテゴリに、新規カテゴリ定義ボードを追加
        UcTool_CreateLabel.AddToolItem(ucTool_EditLabelDefine)

        RemoveHandler UcTool_CreateLabel.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        RemoveHandler ucTool_EditLabelDefine.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler UcTool_CreateLabel.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler ucTool_EditLabelDefine.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

        Dim ucLabelItem As ucToolContents_LabelItem
        ' Each row becomes one item keyed by its ID column as text. An empty table leaves a board
        ' holding only the edit item.
        For Each dr As DataRow In StartUp.MSP.KTH.LabelDefine.DT_LabelDefine.Rows
            ucLabelItem = New ucToolContents_LabelItem
            ucLabelItem.LabelDefineID = dr("ID").ToString
            UcTool_CreateLabel.AddToolContents(ucLabelItem)

            ' Items are new instances on each rebuild, so they only need AddHandler and no
            ' removal.
            AddHandler ucLabelItem.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

            AddHandler ucLabelItem.ItemClick, AddressOf ItemClick_LabelItem
        Next
        ' Called after the loop so the edit item sits behind every label item added above in the
        ' z-order.
        ucTool_EditLabelDefine.SendToBack()
        UcTool_CreateLabel.Expand = True
        UcTool_CreateLabel.Refresh()

    End Sub

    ''' <summary>
    ''' Passes the clicked item's LabelDefineID to the KTH layout and switches to AddKouteiLabel,
    ''' keeping LastControlMode equal to it. Focus goes back to the item so its PreviewKeyDown keeps
    ''' routing keys to the layout.
    ''' </summary>
    Public Sub ItemClick_LabelItem(sender As Object, e As EventArgs)
        Dim ucItem As ucToolContents_LabelItem = DirectCast(sender, ucToolContents_LabelItem)
        StartUp.MSP.KTH.Layout.SetLabelID(ucItem.LabelDefineID)
        StartUp.MSP.KTH.Layout.ActiveControlMode = KouteihyouLayout.ControlMode.AddKouteiLabel
        StartUp.MSP.KTH.Layout.LastControlMode = StartUp.MSP.KTH.Layout.ActiveControlMode
        StartUp.MSP.KTH.Layout.SetCursor(StartUp.MSP.ucKTH_DOC)
        ucItem.Focus()
    End Sub

    ''' <summary>
    ''' Same rebuild pattern as SetUcTool_LabelItems, but it draws from two tables and skips rows
    ''' whose IsVisible column is False. Kondate items are therefore listed before Shokuzai items.
    ''' CBool needs each IsVisible value to be convertible to Boolean.
    ''' </summary>
    Public Sub SetUcTool_DosenItems()
        ucTool_SetDousen.RemoveTools()
        ucTool_SetDousen.AddToolItem(ucTool_EditDousenDefine)

        RemoveHandler ucTool_SetDousen.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        RemoveHandler ucTool_EditDousenDefine.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler ucTool_SetDousen.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler ucTool_EditDousenDefine.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

        Dim ucItem As ucToolContents_DousenItem

        For Each dr As DataRow In StartUp.MSP.DSZ.DousenDefine_Kondate.DT_DsnKondate.Rows
            If CBool(dr("Kondate_IsVisible")) Then
                ucItem = New ucToolContents_DousenItem
                ucItem.DousenDefineID = dr("Kondate_ID").ToString
                ucTool_SetDousen.AddToolContents(ucItem)

                AddHandler ucItem.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

                AddHandler ucItem.ItemClick, AddressOf ItemClick_DousenItem
            End If
        Next
        For Each dr As DataRow In StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows
            If CBool(dr("Shokuzai_IsVisible")) Then
                ucItem = New ucToolContents_DousenItem
                ucItem.DousenDefineID = dr("Shokuzai_ID").ToString
                ucTool_SetDousen.AddToolContents(ucItem)

                AddHandler ucItem.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown

                AddHandler ucItem.ItemClick, AddressOf ItemClick_DousenItem
            End If
        Next
        ucTool_EditDousenDefine.SendToBack()
        ucTool_SetDousen.Expand = True
        ucTool_SetDousen.Refresh()
    End Sub
    ''' <summary>
    ''' Dousen counterpart of ItemClick_LabelItem: it passes the item's DousenDefineID to the DSZ
    ''' layout and enters AddDousen mode.
    ''' </summary>
    Public Sub ItemClick_DousenItem(sender As Object, e As EventArgs)
        Dim ucItem As ucToolContents_DousenItem = DirectCast(sender, ucToolContents_DousenItem)
        StartUp.MSP.DSZ.Layout.SetDousenDefineID(ucItem.DousenDefineID)
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.AddDousen
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
        ucItem.Focus()
    End Sub

    ''' <summary>
    ''' Any mode other than DSZ or KTH drops the key without a handler.
    ''' </summary>
    Private Sub ucTool_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        Select Case StartUp.MSP.CurrentSystemMode
            Case SystemMode.DSZ
                StartUp.MSP.DSZ.Layout.PreviewKeyDown(sender, e)
            Case SystemMode.KTH
                StartUp.MSP.KTH.Layout.PreviewKeyDown(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Clears BasePointHor.IsFirstSetted before entering SetScaleY, so the flag starts reset for
    ''' this scale setting. The X item below does the same with BasePointVer and SetScaleX.
    ''' </summary>
    Private Sub ucTool_SetBaseY_ItemClick(sender As Object, e As EventArgs) Handles ucTool_SetBaseY.ItemClick
        StartUp.MSP.DSZ.Layout.BasePointHor.IsFirstSetted = False
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.SetScaleY
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
        ucTool_SetBaseY.Focus()
    End Sub

    Private Sub ucTool_SetBaseX_ItemClick(sender As Object, e As EventArgs) Handles ucTool_SetBaseX.ItemClick
        StartUp.MSP.DSZ.Layout.BasePointVer.IsFirstSetted = False
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.SetScaleX
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
        ' Unlike the Y handler, this focuses the form itself rather than ucTool_SetBaseX.
        Focus()
    End Sub

    Private Sub ucTool_SetBaseY_Load(sender As Object, e As EventArgs) Handles ucTool_SetBaseY.Load
    End Sub

    Private Sub ucTool_EditDousenDefine_Load(sender As Object, e As EventArgs) Handles ucTool_EditDousenDefine.Load
    End Sub

    Private Sub ucTool_EditDousenDefine_ItemClick(sender As Object, e As EventArgs) Handles ucTool_EditDousenDefine.ItemClick
        SetDousenDefine()
    End Sub
    ''' <summary>
    ''' Copies both definition tables into unbound grid rows, with VirtualMode off so Rows.Add holds
    ''' the data itself. Table columns are matched to grid columns by name. Every table column needs
    ''' a same-named grid column, or Columns(name) returns Nothing and .Index throws. IsVisible
    ''' cells keep their typed value for the combo box, and a DBNull there is replaced with the
    ''' column's DefaultValue. All other cells are copied as text.
    ''' </summary>
    Private Sub SetDousenDefine()
        Using frm As New frmSetDousenDefine
            frm.dgvKondateDefine.VirtualMode = False
            frm.dgvShokuzaiDefine.VirtualMode = False
            Dim ColID As Integer

            Dim KondateDefine As MSP_DousenDefine_Kondate = StartUp.MSP.DSZ.DousenDefine_Kondate
            Dim ShokuzaiDefine As MSP_DousenDefine_Shokuzai = StartUp.MSP.DSZ.DousenDefine_Shokuzai

            For Each dr As DataRow In KondateDefine.DT_DsnKondate.Rows
                Dim dgvRowDef As New DataGridViewRow
                dgvRowDef.CreateCells(frm.dgvKondateDefine)

                For Each dc As DataColumn In KondateDefine.DT_DsnKondate.Columns
                    ColID = frm.dgvKondateDefine.Columns(dc.ColumnName).Index

                    If dc.ColumnName = "Kondate_IsVisible" Then
                        'コンボボックスに設定
                        If IsDBNull(dr(dc.ColumnName)) = True Then
                            dgvRowDef.Cells(ColID).Value = dr.Table.Columns(dc.ColumnName).DefaultValue
                        Else
                            dgvRowDef.Cells(ColID).Value = dr(dc.ColumnName)
                        End If
                    Else
                        dgvRowDef.Cells(ColID).Value = dr(dc.ColumnName).ToString
                    End If
                Next
                frm.dgvKondateDefine.Rows.Add(dgvRowDef)
            Next
            For Each dr As DataRow In ShokuzaiDefine.DT_DsnShokuzai.Rows
                Dim dgvRowDef As New DataGridViewRow
                dgvRowDef.CreateCells(frm.dgvShokuzaiDefine)

                For Each dc As DataColumn In ShokuzaiDefine.DT_DsnShokuzai.Columns
                    ColID = frm.dgvShokuzaiDefine.Columns(dc.ColumnName).Index

                    If dc.ColumnName = "Shokuzai_IsVisible" Then
                        'コンボボックスに設定
                        If IsDBNull(dr(dc.ColumnName)) = True Then
                            dgvRowDef.Cells(ColID).Value = dr.Table.Columns(dc.ColumnName).DefaultValue
                        Else
                            dgvRowDef.Cells(ColID).Value = dr(dc.ColumnName)
                        End If
                    Else
                        dgvRowDef.Cells(ColID).Value = dr(dc.ColumnName).ToString
                    End If
                Next
                frm.dgvShokuzaiDefine.Rows.Add(dgvRowDef)
            Next

            ' Cancelling leaves both tables untouched. On OK, Initialize runs on both definitions
            ' before the grid rows are copied back, so each table is rebuilt only from what the
            ' dialog shows.
            If frm.ShowDialog = DialogResult.OK Then
                KondateDefine.Initialize()
                ShokuzaiDefine.Initialize()

                For Each dgvRow As DataGridViewRow In frm.dgvKondateDefine.Rows
                    ' Skips the grid's placeholder row for new entries, so it never becomes an
                    ' empty data row.
                    If dgvRow.IsNewRow = False Then
                        Dim dr = KondateDefine.DT_DsnKondate.NewRow

                        If IsNothing(dr) = False Then
                            For Each dgvCol As DataGridViewColumn In frm.dgvKondateDefine.Columns
                                ' Each cell is copied by grid column name, and Nothing becomes
                                ' DBNull. A failure such as a grid column with no matching table
                                ' column or a value of the wrong type is caught per cell, which
                                ' leaves that field at the new row's default while the rest of the
                                ' row is still copied.
                                If IsNothing(dgvCol) = False AndAlso IsNothing(dgvCol) = False Then
                                    Try
                                        If IsNothing(dgvRow.Cells(dgvCol.Name).Value) = True Then
                                            dr(dgvCol.Name) = DBNull.Value
                                        Else
                                            dr(dgvCol.Name) = dgvRow.Cells(dgvCol.Name).Value
                                        End If
                                    Catch ex As Exception

                                    End Try

                                End If
                            Next
                            ' Rows typed in the dialog have no ID yet, so they get one from
                            ' GetNewID. This keeps every board item built later keyed.
                            If IsDBNull(dr("Kondate_ID")) Then
                                dr("Kondate_ID") = KondateDefine.GetNewID
                            End If
                            KondateDefine.DT_DsnKondate.Rows.Add(dr)
                        End If
                    End If
                Next
                For Each dgvRow As DataGridViewRow In frm.dgvShokuzaiDefine.Rows
                    If dgvRow.IsNewRow = False Then
                        Dim dr = ShokuzaiDefine.DT_DsnShokuzai.NewRow

                        If IsNothing(dr) = False Then
                            For Each dgvCol As DataGridViewColumn In frm.dgvShokuzaiDefine.Columns
                                If IsNothing(dgvCol) = False AndAlso IsNothing(dgvCol) = False Then
                                    Try
                                        If IsNothing(dgvRow.Cells(dgvCol.Name).Value) = True Then
                                            dr(dgvCol.Name) = DBNull.Value
                                        Else
                                            dr(dgvCol.Name) = dgvRow.Cells(dgvCol.Name).Value
                                        End If
                                    Catch ex As Exception

                                    End Try

                                End If
                            Next
                            ' Same ID rule for Shokuzai rows, which draw from ShokuzaiDefine's own
                            ' GetNewID.
                            If IsDBNull(dr("Shokuzai_ID")) Then
                                dr("Shokuzai_ID") = ShokuzaiDefine.GetNewID
                            End If
                            ShokuzaiDefine.DT_DsnShokuzai.Rows.Add(dr)
                        End If
                    End If
                Next


                ' Rebuilds the board so added rows, new IDs and visibility changes show up, then
                ' redraws the diagram with the new definitions.
                SetUcTool_DosenItems()
                StartUp.MSP.DSZ.Layout.RefreshDousenzu()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Each toolbar button sets one DSZ mode, mirrors it into LastControlMode and updates the
    ''' cursor, the same three steps the board item handlers use.
    ''' </summary>
    Private Sub tsbDSZ_Pointer_Click(sender As Object, e As EventArgs) Handles tsbDSZ_Pointer.Click
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
    End Sub

    Private Sub tsbDSZ_Move_Click(sender As Object, e As EventArgs) Handles tsbDSZ_Move.Click
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.Move
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
    End Sub

    Private Sub tsbDSZ_ZoomIn_Click(sender As Object, e As EventArgs) Handles tsbDSZ_ZoomIn.Click
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.ZoomIn
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
    End Sub

    Private Sub tsbDSZ_ZoomOut_Click(sender As Object, e As EventArgs) Handles tsbDSZ_ZoomOut.Click
        StartUp.MSP.DSZ.Layout.ActiveControlMode = DousenzuLayout.ControlMode.ZoomOut
        StartUp.MSP.DSZ.Layout.LastControlMode = StartUp.MSP.DSZ.Layout.ActiveControlMode
        StartUp.MSP.DSZ.Layout.SetCursor(StartUp.MSP.ucDSZ_DOC)
    End Sub

    Private Sub ucToolContents_OpenFloorImage_Load(sender As Object, e As EventArgs) Handles ucToolContents_OpenFloorImage.Load
    End Sub

    Private Sub ucToolContents_ImageButton_Load(sender As Object, e As EventArgs) Handles ucToolContents_ImageButton.Load
    End Sub


    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

    End Sub

    ''' <summary>
    ''' Acts only while the box has focus, so text written into it by code does not move the
    ''' selection. Val reads the leading number and ignores the rest. For example, "12.5mm" gives
    ''' 12.5 and "abc" gives 0. The grip of the current selection set moves to (X, Y) and the
    ''' diagram redraws.
    ''' </summary>
    Private Sub tstb_X_TextChanged(sender As Object, e As EventArgs) Handles tstb_X.TextChanged
        If tstb_X.Focused Then
            StartUp.MSP.DSZ.Layout.SetSelectionGripLocation(New PointF(CSng(Val(tstb_X.Text)), CSng(Val(tstb_Y.Text))), StartUp.MSP.DSZ.Layout.ArySelectionSet, StartUp.MSP.DSZ.Layout.DisplaySet)
            StartUp.MSP.DSZ.Layout.RefreshDousenzu()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the X handler. Both boxes are read on every change, so editing Y keeps the current
    ''' X.
    ''' </summary>
    Private Sub tstb_Y_TextChanged(sender As Object, e As EventArgs) Handles tstb_Y.TextChanged
        If tstb_Y.Focused Then
            StartUp.MSP.DSZ.Layout.SetSelectionGripLocation(New PointF(CSng(Val(tstb_X.Text)), CSng(Val(tstb_Y.Text))), StartUp.MSP.DSZ.Layout.ArySelectionSet, StartUp.MSP.DSZ.Layout.DisplaySet)
            StartUp.MSP.DSZ.Layout.RefreshDousenzu()
        End If
    End Sub

    Private Sub tstb_R_TextChanged(sender As Object, e As EventArgs) Handles tstb_R.TextChanged
        If tstb_R.Focused Then
        End If
    End Sub

    Private Sub tsmFile_New_Click(sender As Object, e As EventArgs) Handles tsmFile_New.Click
        StartUp.MSP.NewFile()
    End Sub

    Private Sub tsmFile_Open_Click(sender As Object, e As EventArgs) Handles tsmFile_Open.Click
        StartUp.MSP.OpenFile()
    End Sub

    ''' <summary>
    ''' An existing file whose extension is .MSPF in any letter case, such as "plan.mspf", is
    ''' overwritten in place only after Yes, and No saves nothing. A missing file or another
    ''' extension goes to SaveFile(False), the same call Save As makes.
    ''' </summary>
    Private Sub tsmFile_Save_Click(sender As Object, e As EventArgs) Handles tsmFile_Save.Click
        If File.Exists(StartUp.MSP.FilePath_MSPF) Then
            If Path.GetExtension(StartUp.MSP.FilePath_MSPF).ToUpper = ".MSPF" Then

                If MessageBox.Show(Me, "ファイルを上書き保存しますか？", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    StartUp.MSP.SaveFile(StartUp.MSP.FilePath_MSPF, False)
                End If
            Else
                StartUp.MSP.SaveFile(False)
            End If
        Else
            StartUp.MSP.SaveFile(False)
        End If

    End Sub

    Private Sub tsmFile_SaveAs_Click(sender As Object, e As EventArgs) Handles tsmFile_SaveAs.Click
        StartUp.MSP.SaveFile(False)
    End Sub


    Private Sub tsmFile_End_Click(sender As Object, e As EventArgs) Handles tsmFile_End.Click
        Me.Close()
    End Sub

    Private Sub FrmMain_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

    End Sub

    ''' <summary>
    ''' If another process with this name is running, only this instance's AppTempDirectory is
    ''' deleted. Otherwise every subdirectory of TempDirectory is removed, including those left by
    ''' earlier runs. Deletion errors are ignored so closing continues.
    ''' </summary>
    Private Sub FrmMain_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If IsLoadComplete = True Then

        End If

        If System.Diagnostics.Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            If Directory.Exists(StartUp.MSP.AppTempDirectory) Then
                Try
                    Directory.Delete(StartUp.MSP.AppTempDirectory, True)
                Catch ex As Exception

                End Try
            End If
        Else
            If Directory.Exists(StartUp.MSP.TempDirectory) Then
                For Each appdir As String In Directory.GetDirectories(StartUp.MSP.TempDirectory)
                    Try
                        Directory.Delete(appdir, True)
                    Catch ex As Exception

                    End Try
                Next
            End If

        End If

        ' The flag is set before the paint workers are asked to stop. CancelAsync only posts a
        ' request, so the window is minimized and the UI thread then blocks for 5000 ms while the
        ' workers may see it.
        StartUp.MSP.IsCloseMainWindow = True

        WindowState = FormWindowState.Minimized
        StartUp.MSP.KTH.Layout.bgwPaint.CancelAsync()
        StartUp.MSP.DSZ.Layout.bgwPaint.CancelAsync()

        Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' CheckSecurityDate runs first so the dialog shows the result of a fresh check.
    ''' </summary>
    Private Sub mnuLicenseInfo_Click(sender As Object, e As EventArgs) Handles mnuLicenseInfo.Click
        StartUp.MSP.SEC.CheckSecurityDate()
        StartUp.MSP.SEC.ShowSecurityDialog(Me.Icon, "ライセンス情報", "OK")
    End Sub

    Private Sub mnuVersionInfo_Click(sender As Object, e As EventArgs) Handles mnuVersionInfo.Click
        Using frm As New VersionInfoForm()
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Toggles the check mark, stores it in CNF and saves the setting at once so it persists. Both
    ''' views then redraw to apply the new date display.
    ''' </summary>
    Private Sub tsmView_JapaneseDate_Click(sender As Object, e As EventArgs) Handles tsmView_JapaneseDate.Click
        tsmView_JapaneseDate.Checked = Not tsmView_JapaneseDate.Checked
        StartUp.MSP.CNF.IsJapaneseDate = tsmView_JapaneseDate.Checked
        StartUp.MSP.CNF.Save()
        StartUp.MSP.KTH.Layout.RefreshKouteihyou()
        StartUp.MSP.DSZ.Layout.RefreshDousenzu()
    End Sub

    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs)

    End Sub
#End Region

    Private Sub ucToolContents_KouteiItem_Load(sender As Object, e As EventArgs) Handles ucToolContents_KouteiItem.Load

    End Sub

    ''' <summary>
    ''' Enters AddKouteiItem on the KTH layout. Like the X base handler, it focuses the form rather
    ''' than the clicked item.
    ''' </summary>
    Private Sub ucToolContents_KouteiItem_ItemClick(sender As Object, e As EventArgs) Handles ucToolContents_KouteiItem.ItemClick
        StartUp.MSP.KTH.Layout.ActiveControlMode = KouteihyouLayout.ControlMode.AddKouteiItem
        StartUp.MSP.KTH.Layout.LastControlMode = StartUp.MSP.KTH.Layout.ActiveControlMode
        StartUp.MSP.KTH.Layout.SetCursor(StartUp.MSP.ucKTH_DOC)
        Focus()
    End Sub

    Private Sub ucTool_EditLabelDefine_Load(sender As Object, e As EventArgs) Handles ucTool_EditLabelDefine.Load

    End Sub

    ''' <summary>
    ''' Label counterpart of ucTool_EditDousenDefine_ItemClick.
    ''' </summary>
    Private Sub ucTool_EditLabelDefine_ItemClick(sender As Object, e As EventArgs) Handles ucTool_EditLabelDefine.ItemClick
        SetLabelDefine()
    End Sub
End Class
