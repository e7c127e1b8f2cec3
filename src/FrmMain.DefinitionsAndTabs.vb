' Handles the main form's definition dialogs, toolbar modes, fit-to-window commands, printing, tab
' switching and closing, all working on the shared StartUp.MSP state. The label and area
' definition editors share one pattern: copy the DataTable into a modal grid, rebuild the table
' from the grid on OK, rebuild the dependent tool list, redraw the layout, and optionally write
' the table back to a default XML file. The four toolbar handlers and the area item click each set
' the layout's ActiveControlMode, copy it to LastControlMode, and update the cursor on the
' document control. Tab handlers confirm unsaved basic-information edits, switch
' CurrentSystemMode, and draw vertical tab captions themselves, while FormClosing offers to save
' before exit.
Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies DT_LabelDefine into the dialog grid as text, and after OK rebuilds the table from the
    ''' grid rows. The order after OK matters: Initialize runs first, then every grid row is added
    ''' back, then the tool items and layout are refreshed from the new table.
    ''' </summary>
    Private Sub SetLabelDefine()
        Dim DefaultFileName As String = "Default_LabelDefine.xml"
        ' One path serves two purposes: it is read when the table is empty and written when the
        ' dialog's default-setting box is checked.
        Dim DefaultFilePath As String = IO.Path.Combine(StartUp.MSP.ConfigDirectory, DefaultFileName)

        Using frmLabelDefine As New frmSetLabelDefine
            ' With VirtualMode off the grid stores cell values itself, which the explicit Rows.Add
            ' calls below rely on.
            frmLabelDefine.dgvLabelDefine.VirtualMode = False

            ' ラベル定義情報オブジェクト取得
            Dim LblDefine = StartUp.MSP.KTH.LabelDefine

            ' 定義情報が0件の場合
            ' 初期デフォルト定義ファイル読み込み
            If LblDefine.DT_LabelDefine.Rows.Count = 0 Then
                ' The default file is loaded only when there are zero rows, so existing
                ' definitions are never replaced by the defaults.
                StartUp.MSP.KTH.LoadTable_FromXML(LblDefine.DT_LabelDefine, DefaultFilePath)
            End If

            '定義の数だけグリッドに行を追加
            For Each DR As DataRow In LblDefine.DT_LabelDefine.Rows
                Dim row As New DataGridViewRow
                row.CreateCells(frmLabelDefine.dgvLabelDefine)
                For Each col As DataColumn In LblDefine.DT_LabelDefine.Columns
                    ' Each table column needs a grid column with the same name; otherwise
                    ' Columns(name) returns Nothing and reading Index fails.
                    Dim colIndex As Integer = CType(frmLabelDefine.dgvLabelDefine.Columns(col.ColumnName), DataGridViewBand).Index
                    ' Every value goes into the grid as a string; DBNull becomes "" here, which
                    ' the copy-back below turns into DBNull again.
                    row.Cells(colIndex).Value = DR(col.ColumnName).ToString
                Next
                frmLabelDefine.dgvLabelDefine.Rows.Add(row)
            Next

            ' Only OK commits; on Cancel the table keeps its rows, including any defaults just
            ' loaded above.
            If frmLabelDefine.ShowDialog = DialogResult.OK Then
                ' 現在の定義オブジェクトを初期化する
                LblDefine.Initialize()

                ' 定義更新された場合
                For Each frmDGVRow As DataGridViewRow In frmLabelDefine.dgvLabelDefine.Rows
                    ' The grid's blank entry row for new input is skipped so it never becomes an
                    ' empty definition.
                    If frmDGVRow.IsNewRow Then Continue For

                    Dim NewDR As DataRow = LblDefine.DT_LabelDefine.NewRow
                    If IsNothing(NewDR) Then Continue For

                    ' セル値をコピー
                    For Each col As DataGridViewColumn In frmLabelDefine.dgvLabelDefine.Columns
                        If IsNothing(col) Then Continue For
                        If IsNothing(col) Then Continue For

                        ' A failing cell is swallowed on its own, for example a grid column with
                        ' no table column of that name or a value the column type rejects; that
                        ' field keeps the NewRow default.
                        Try
                            ' Nothing or "" is stored as DBNull. A row the user added with a blank
                            ' ID cell therefore reaches the check below with DBNull and receives
                            ' GetNewID.
                            If IsNothing(frmDGVRow.Cells(col.Name).Value) OrElse frmDGVRow.Cells(col.Name).Value.ToString = "" Then
                                NewDR(col.Name) = DBNull.Value
                            Else
                                NewDR(col.Name) = frmDGVRow.Cells(col.Name).Value
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    '新たなIDを振る
                    If IsDBNull(NewDR("ID")) Then
                        ' Rows that came from the table keep the ID shown in the grid; only rows
                        ' without an ID get a new one.
                        NewDR("ID") = LblDefine.GetNewID
                    End If

                    '定義情報に追加
                    LblDefine.DT_LabelDefine.Rows.Add(NewDR)
                Next

                ' The tool list is rebuilt before the redraw so both reflect the table just
                ' rebuilt.
                SetUcTool_LabelItems()

                Dim Layout = StartUp.MSP.KTH.Layout
                Layout.RefreshKouteihyou()

                '次回起動時も設定を反映させる場合は設定ファイルに保存しておく
                If frmLabelDefine.chkDefaultSetting.Checked Then
                    Dim DT = LblDefine.DT_LabelDefine
                    ' The whole current table overwrites the default file, which is read again
                    ' only when the table is empty.
                    StartUp.MSP.KTH.SaveTable_ToXML(DT, DefaultFilePath)
                End If

            End If
        End Using
    End Sub

    ''' <summary>
    ''' Setting LastControlMode together with ActiveControlMode keeps both in the same mode; the
    ''' Move, ZoomIn and ZoomOut buttons below follow the same three steps.
    ''' </summary>
    Private Sub tsbKTH_Pointer_Click(sender As Object, e As EventArgs) Handles tsbKTH_Pointer.Click
        With StartUp.MSP.KTH.Layout
            .ActiveControlMode = KouteihyouLayout.ControlMode.Pointer
            .LastControlMode = .ActiveControlMode
            .SetCursor(StartUp.MSP.ucKTH_DOC)
        End With
    End Sub

    Private Sub tsbKTH_Move_Click(sender As Object, e As EventArgs) Handles tsbKTH_Move.Click
        With StartUp.MSP.KTH.Layout
            .ActiveControlMode = KouteihyouLayout.ControlMode.Move
            .LastControlMode = .ActiveControlMode
            .SetCursor(StartUp.MSP.ucKTH_DOC)
        End With
    End Sub

    Private Sub tsbKTH_ZoomIn_Click(sender As Object, e As EventArgs) Handles tsbKTH_ZoomIn.Click
        With StartUp.MSP.KTH.Layout
            .ActiveControlMode = KouteihyouLayout.ControlMode.ZoomIn
            .LastControlMode = .ActiveControlMode
            .SetCursor(StartUp.MSP.ucKTH_DOC)
        End With
    End Sub

    Private Sub tsbKTH_ZoomOut_Click(sender As Object, e As EventArgs) Handles tsbKTH_ZoomOut.Click
        With StartUp.MSP.KTH.Layout
            .ActiveControlMode = KouteihyouLayout.ControlMode.ZoomOut
            .LastControlMode = .ActiveControlMode
            .SetCursor(StartUp.MSP.ucKTH_DOC)
        End With
    End Sub

    Private Sub UcTool_EditKuikiDefine_Load(sender As Object, e As EventArgs) Handles UcTool_EditKuikiDefine.Load
    End Sub

    ''' <summary>
    ''' Clicking the edit item opens the area definition dialog.
    ''' </summary>
    Private Sub UcTool_EditKuikiDefine_ItemClick(sender As Object, e As EventArgs) Handles UcTool_EditKuikiDefine.ItemClick
        SetKuikiDefine()
    End Sub

    ''' <summary>
    ''' Works like SetLabelDefine on DT_KuikiDefine, with two differences: IsLegendItem goes into
    ''' the grid as a typed value, and on copy-back only Nothing becomes DBNull.
    ''' </summary>
    Private Sub SetKuikiDefine()
        Dim DefaultFileName As String = "Default_KuikiDefine.xml"
        Dim DefaultFilePath As String = IO.Path.Combine(StartUp.MSP.ConfigDirectory, DefaultFileName)

        Using frmKuikiDefine As New frmSetKuikiDefine
            frmKuikiDefine.dgvKuikiDefine.VirtualMode = False

            ' 区域定義情報オブジェクト取得
            Dim KuikiDefine = StartUp.MSP.KTH.KuikiDefine

            ' 定義情報が0件の場合
            ' 初期デフォルト定義ファイル読み込み
            If KuikiDefine.DT_KuikiDefine.Rows.Count = 0 Then
                StartUp.MSP.KTH.LoadTable_FromXML(KuikiDefine.DT_KuikiDefine, DefaultFilePath)
            End If

            '定義の数だけグリッドに行を追加
            For Each DR As DataRow In KuikiDefine.DT_KuikiDefine.Rows
                Dim row As New DataGridViewRow
                row.CreateCells(frmKuikiDefine.dgvKuikiDefine)
                For Each col As DataColumn In KuikiDefine.DT_KuikiDefine.Columns
                    Dim colIndex As Integer = CType(frmKuikiDefine.dgvKuikiDefine.Columns(col.ColumnName), DataGridViewBand).Index
                    ' IsLegendItem keeps its typed value instead of text; when the field is DBNull
                    ' the DataColumn's DefaultValue is shown instead.
                    If col.ColumnName = "IsLegendItem" Then
                        If IsDBNull(DR(col.ColumnName)) Then
                            row.Cells(colIndex).Value = DR.Table.Columns(col.ColumnName).DefaultValue
                        Else
                            row.Cells(colIndex).Value = DR(col.ColumnName)
                        End If
                    Else
                        row.Cells(colIndex).Value = DR(col.ColumnName).ToString
                    End If
                Next
                frmKuikiDefine.dgvKuikiDefine.Rows.Add(row)
            Next

            If frmKuikiDefine.ShowDialog = DialogResult.OK Then
                ' 現在の定義オブジェクトを初期化する
                KuikiDefine.Initialize()

                ' 定義更新された場合
                For Each frmDGVRow As DataGridViewRow In frmKuikiDefine.dgvKuikiDefine.Rows
                    If frmDGVRow.IsNewRow Then Continue For

                    Dim NewDR As DataRow = KuikiDefine.DT_KuikiDefine.NewRow
                    If IsNothing(NewDR) Then Continue For

                    ' セル値をコピー
                    For Each col As DataGridViewColumn In frmKuikiDefine.dgvKuikiDefine.Columns
                        If IsNothing(col) Then Continue For
                        If IsNothing(col) Then Continue For

                        Try
                            ' Unlike the label dialog, an empty string is assigned as it is; if
                            ' the column type rejects it, the Catch leaves that field at the
                            ' NewRow default.
                            If IsNothing(frmDGVRow.Cells(col.Name).Value) Then
                                NewDR(col.Name) = DBNull.Value
                            Else
                                NewDR(col.Name) = frmDGVRow.Cells(col.Name).Value
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    '新たなIDを振る
                    If IsDBNull(NewDR("ID")) Then
                        ' A new ID is assigned only when ID is still DBNull after the copy.
                        NewDR("ID") = KuikiDefine.GetNewID
                    End If

                    '定義情報に追加
                    KuikiDefine.DT_KuikiDefine.Rows.Add(NewDR)
                Next

                SetUcTool_KuikiItems()

                Dim Layout = StartUp.MSP.KTH.Layout
                Layout.RefreshKouteihyou()

                '次回起動時も設定を反映させる場合は設定ファイルに保存しておく
                If frmKuikiDefine.chkDefaultSetting.Checked Then
                    Dim DT = KuikiDefine.DT_KuikiDefine
                    StartUp.MSP.KTH.SaveTable_ToXML(DT, DefaultFilePath)
                End If

            End If
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the area tool panel from DT_KuikiDefine: it clears the panel, puts the edit item
    ''' back, then adds one item per table row that carries that row's ID.
    ''' </summary>
    Sub SetUcTool_KuikiItems()
        ' KuikiDefine定義を取得し定義一覧にセット
        UcTool_CreateKuiki.RemoveTools()
        UcTool_CreateKuiki.AddToolItem(Me.UcTool_EditKuikiDefine)
        ' Removing the handlers before adding them keeps exactly one subscription on these two
        ' long-lived controls, however often this method runs.
        RemoveHandler UcTool_CreateKuiki.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        RemoveHandler UcTool_EditKuikiDefine.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler UcTool_CreateKuiki.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        AddHandler UcTool_EditKuikiDefine.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
        For Each DR As DataRow In StartUp.MSP.KTH.KuikiDefine.DT_KuikiDefine.Rows
            ' Each item is a new instance, so its handlers are only added, never removed.
            Dim crtKouteiKuiki As New ucToolContents_KuikiItem
            ' The ID is stored as text; a click later passes it to Layout.SetKuikiID.
            crtKouteiKuiki.KuikiDefineID = DR("ID").ToString
            UcTool_CreateKuiki.AddToolContents(crtKouteiKuiki)
            AddHandler crtKouteiKuiki.PreviewKeyDown, AddressOf ucTool_PreviewKeyDown
            AddHandler crtKouteiKuiki.ItemClick, AddressOf ItemClick_KuikiItem
        Next

        ' SendToBack runs after the items are added, so the edit item is moved behind them in
        ' z-order.
        Me.UcTool_EditKuikiDefine.SendToBack()
        Me.UcTool_CreateKuiki.Expand = True
        UcTool_CreateKuiki.Refresh()
    End Sub

    ''' <summary>
    ''' Sets the clicked item's definition ID on the layout first, then switches to AddKouteiKuiki
    ''' mode.
    ''' </summary>
    Sub ItemClick_KuikiItem(ByVal sender As Object, ByVal e As EventArgs)
        Dim itm = DirectCast(sender, ucToolContents_KuikiItem)
        StartUp.MSP.KTH.Layout.SetKuikiID(itm.KuikiDefineID)    '区域に設定する区域定義を定義する

        With StartUp.MSP.KTH.Layout
            .ActiveControlMode = KouteihyouLayout.ControlMode.AddKouteiKuiki
            .LastControlMode = .ActiveControlMode
            .SetCursor(StartUp.MSP.ucKTH_DOC)
        End With

        ' Focus returns to the clicked item once the mode is set.
        itm.Focus()
    End Sub

    Private Sub UcTool_CreateKuiki_Load(sender As Object, e As EventArgs) Handles UcTool_CreateKuiki.Load

    End Sub

    Private Sub pnlDSZ_Document_Paint(sender As Object, e As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Fits the whole print area, anchored at the origin, into the document panel.
    ''' </summary>
    Private Sub tsbDSZ_AutoFit_Click(sender As Object, e As EventArgs) Handles tsbDSZ_AutoFit.Click
        Dim KTH_Area = StartUp.MSP.KTH.KouteihyouArea
        Dim maxRectangle = New Rectangle(0, 0, KTH_Area.PrintArea_W, KTH_Area.PrintArea_H)

        ' Document上の縮小描画縮尺を求める
        Dim Scale As Single
        ' Scale is filled by this call, and rct is the fitted rectangle whose position becomes the
        ' offset below.
        Dim rct As Rectangle = StartUp.MSP.KTH.Layout.DisplaySet.GetFitScale_Rect(maxRectangle, Me.pnlKTH_Document.DisplayRectangle.Size, Scale)
        ' 表示倍率
        StartUp.MSP.KTH.Layout.DisplaySet.Scale = Scale
        ' Keeps the zoom index in step with the new scale value.
        StartUp.MSP.KTH.Layout.DisplaySet.SetZoomIndex_FromZoomValue(Scale)
        ' 表示位置評価
        StartUp.MSP.KTH.Layout.DisplaySet.Offset = New Point(0 - rct.X, 0 - rct.Y)

        ' Redraws once, after scale, zoom index and offset have all been set.
        StartUp.MSP.KTH.Layout.RefreshKouteihyou()

    End Sub

    Private Sub tsbAutoFit_DSZ_Click(sender As Object, e As EventArgs) Handles tsbAutoFit_DSZ.Click
        ' Without a floor image there is no rectangle to fit, so nothing changes.
        If IsNothing(StartUp.MSP.DSZ.FloorImgSet) Then Exit Sub

        ' 床面画像の外枠に合わせる
        Dim maxRectangle = StartUp.MSP.DSZ.getImageRect()

        ' Document上の縮小描画縮尺を求める
        Dim Scale As Single
        ' Same fitting steps as the toolbar fit above, but against the floor image rectangle and
        ' the other document panel.
        Dim rct As Rectangle = StartUp.MSP.DSZ.Layout.DisplaySet.GetFitScale_Rect(maxRectangle, Me.pnlDSZ_Document.DisplayRectangle.Size, Scale)
        ' 表示倍率
        StartUp.MSP.DSZ.Layout.DisplaySet.Scale = Scale
        StartUp.MSP.DSZ.Layout.DisplaySet.SetZoomIndex_FromZoomValue(Scale)
        ' 表示位置評価
        StartUp.MSP.DSZ.Layout.DisplaySet.Offset = New Point(0 - rct.X, 0 - rct.Y)

        StartUp.MSP.DSZ.Layout.RefreshDousenzu()

    End Sub

    Private Sub tsmFile_Print_Click(sender As Object, e As EventArgs) Handles tsmFile_Print.Click
        ' The preview always covers two pages, indexes 0 through 1, starting at page 0.
        Using frmPRV As New frmPrintPreview

            '印刷ページ情報
            frmPRV.PrintItem = New Print_MSP
            ' These four values fix both the page count and the starting page index.
            frmPRV.PrintItem.PageCount = 2
            frmPRV.PrintItem.PageIndex = 0
            frmPRV.PrintItem.PageIndex_Start = 0
            frmPRV.PrintItem.PageIndex_End = 1

            frmPRV.ShowDialog(Me)
        End Using
    End Sub

    Private Sub tbcMain_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcMain.SelectedIndexChanged
        ' SelectedIndex is -1 when no tab is selected, and then nothing happens.
        If tbcMain.SelectedIndex >= 0 Then
            If tbcMain.TabPages.Item(tbcMain.SelectedIndex).Equals(tbpBasicInformation) Then
                If Not IsNothing(StartUp.MSP) Then
                    ' The basic-information tab reloads its control, while CurrentSystemMode is
                    ' left as it was.
                    StartUp.MSP.SetUcBasicInfomation()
                End If
            ElseIf Not IsNothing(StartUp.MSP) Then
                ' 工程表・動線図のタブで現在のモードを切り替える（基本情報ではそのモードを残す）
                StartUp.MSP.CurrentSystemMode = If(tbcMain.SelectedTab Is tbpDousenzu, SystemMode.DSZ, SystemMode.KTH)
            End If
        End If
    End Sub

    Private Sub UcBasicInformation_Load(sender As Object, e As EventArgs) Handles UcBasicInformation.Load

    End Sub

    ''' <summary>
    ''' メインメニュー　選択時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tbcMain_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles tbcMain.Selecting
        ' 変更が未確定の場合確認メッセージを表示する
        If Me.UcBasicInformation.IsChanged Then
            ' Answering No cancels the tab change and keeps the edits; answering Yes discards them
            ' by clearing IsChanged.
            If MessageBox.Show("基本情報が変更されています。" & vbCrLf &
                                                        "変更を適用せずにキャンセルして移動しますか？",
                                                        "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            Else
                Me.UcBasicInformation.IsChanged = False
            End If
        End If

        ' The history form is closed and released on every selection attempt, even one cancelled
        ' above.
        If Not IsNothing(Me.UcBasicInformation.frmKondateHistory) Then
            Me.UcBasicInformation.frmKondateHistory.Visible = False
            Me.UcBasicInformation.frmKondateHistory.Dispose()
            Me.UcBasicInformation.frmKondateHistory = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Draws each tab with vertical text: the selected tab gets an orange background, and the image
    ''' and caption are drawn in coordinates rotated by -90 degrees.
    ''' </summary>
    Private Sub tbcMain_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles tbcMain.DrawItem

        Dim g As Graphics = e.Graphics
        'テキスト描画にアンチエイリアスを使用する
        g.TextRenderingHint = TextRenderingHint.AntiAlias

        'タブのページを取得
        Dim tp As TabPage = Me.tbcMain.TabPages(e.Index)
        ' rect is in control coordinates; everything after the rotation below uses rotRect
        ' instead.
        Dim rect As Rectangle = Me.tbcMain.GetTabRect(e.Index)

        'タブの背景の描画
        Dim backColor As Color
        If (e.Index = Me.tbcMain.SelectedIndex) Then
            '選択されているタブの背景色
            backColor = Color.Orange
        Else
            'それ以外のタブの背景色
            backColor = tp.BackColor
        End If
        Using b As SolidBrush = New SolidBrush(backColor)
            g.FillRectangle(b, rect)
        End Using

        '縦向きに描画するため座標を回転する
        g.TranslateTransform(rect.Left, rect.Bottom)
        g.RotateTransform(-90)
        Dim rotRect As Rectangle = New Rectangle(0, 0, rect.Height, rect.Width)

        'イメージとテキストの描画 --------------------

        '中央に描画されるようにする
        Dim format As StringFormat = New StringFormat()
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center

        'イメージの描画
        Dim img As Bitmap = Nothing
        ' An image index of 0 or more wins over ImageKey; with no ImageList, img stays Nothing and
        ' only text is drawn.
        If (Me.tbcMain.ImageList IsNot Nothing) Then
            If (tp.ImageIndex >= 0) Then
                'ImageIndexがある時はそれを描画
                img = Me.tbcMain.ImageList.Images(tp.ImageIndex)
            ElseIf (tp.ImageKey <> "") Then
                'ImageKeyがある時
                img = Me.tbcMain.ImageList.Images(tp.ImageKey)
            End If
        End If
        '描画するイメージの大きさ
        Dim imgWidth As Integer = If(Me.tbcMain.ImageList IsNot Nothing, Me.tbcMain.ImageList.ImageSize.Width, 0)
        '描画する位置
        Dim imgLeft As Integer = rotRect.Left + 16
        ' The image is drawn square, using ImageSize.Width for both sides, and centred across the
        ' tab's width.
        Dim imgTop As Integer = rotRect.Top + (rotRect.Height - imgWidth) \ 2
        If (img IsNot Nothing) Then
            'イメージの描画
            g.DrawImage(img, imgLeft, imgTop, imgWidth, imgWidth)
        End If

        'テキストの描画
        Dim textLeft As Integer = imgLeft + 16 + (rotRect.Width - (imgLeft + 16)) / 2
        ' The caption is centred between the end of the image slot and the far end of the tab:
        ' with a 100 by 30 rotRect, imgLeft is 16, textLeft is 32 + (100 - 32) / 2 = 66 and
        ' textTop is 15.
        Dim textTop As Integer = rotRect.Top + rotRect.Height / 2
        Using b As SolidBrush = New SolidBrush(Color.Black)
            g.DrawString(tp.Text, e.Font, b, textLeft, textTop, format)
        End Using

        '後始末
        g.ResetTransform()

    End Sub

    ''' <summary>
    ''' A forced termination closes without any prompt; otherwise the save dialog appears only when
    ''' IsNeedSaveMessage is true.
    ''' </summary>
    Private Sub FrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not IsNothing(StartUp.MSP) Then
            If StartUp.MSP.IsForcedTermination = True Then Exit Sub
        End If

        Dim _IsCancel As Boolean
        If Not IsNothing(StartUp.MSP) AndAlso StartUp.MSP.IsNeedSaveMessage() Then
            Using frmAlartDRG As New frmSaveAlartDialog
                frmAlartDRG.Text = My.Application.Info.Title
                frmAlartDRG.lblPrompt.Text = "アプリケーションを終了しようとしています。" & vbCrLf &
                                             "ファイルに保存しますか？"
                ' Yes saves and No closes without saving; any other result, such as Cancel, keeps
                ' the form open.
                Select Case frmAlartDRG.ShowDialog
                    Case DialogResult.Yes
                        '別名保存
                        Dim result As DialogResult
                        If IO.File.Exists(StartUp.MSP.FilePath_MSPF) Then
                            result = StartUp.MSP.SaveFile(False)
                        Else
                            result = StartUp.MSP.SaveFile(False)
                        End If
                        ' SaveFile is repeated for as long as it returns Retry; afterwards only
                        ' Cancel stops the close.
                        Do While result = DialogResult.Retry
                            result = StartUp.MSP.SaveFile(False)
                        Loop
                        If result = DialogResult.Cancel Then _IsCancel = True
                    Case DialogResult.No
                        '「いいえ」が押されたとき
                    Case Else
                        '「キャンセル」が押されたとき
                        _IsCancel = True
                End Select

            End Using
        End If

        ' _IsCancel starts as False, so the form closes unless one of the Cancel paths above set
        ' it.
        e.Cancel = _IsCancel
    End Sub

End Class
