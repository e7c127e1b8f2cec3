''' <summary>
''' A user control for editing a service day, a work start and end time, a time display interval and
''' a grid of rows keyed by a KondateID column, which it hands to StartUp.MSP when the user applies.
''' Each edit handler sets IsChanged only while its control has focus, so values that code fills in
''' do not count as user edits. Deleting a grid row that has an ID, by key or by button, asks for
''' confirmation and sets IsDeletedRowdata, which the apply button checks before pushing the
''' settings. The history button opens a frmKondateHistory window linked back to this control and
''' its grid.
''' </summary>
Public Class UcBasicInformation
    ''' <summary>
    ''' Holds the history window this control last opened; CellClick disposes it before creating a
    ''' new one.
    ''' </summary>
    Public frmKondateHistory As frmKondateHistory
    ''' <summary>
    ''' Set when a row with a non-empty KondateID is deleted; btnApply_Click asks for an extra
    ''' confirmation while it is set and clears it when the apply goes ahead.
    ''' </summary>
    Public IsDeletedRowdata As Boolean
    ''' <summary>
    ''' Whether the user has edited anything since the last apply; set by the focused-change
    ''' handlers below and cleared by btnApply_Click.
    ''' </summary>
    Public IsChanged As Boolean = False
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Validates the time fields, builds start and end times on the chosen service day, checks that
    ''' the interval fits the span, confirms earlier deletions, then applies and shows the work
    ''' times that StartUp.MSP now holds.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        Dim isError As Boolean = False
        ' Val reads the leading number and returns 0 for empty or non-numeric text, so a blank
        ' field passes as 0. The ElseIf chain stops at the first bad field, and any bad field
        ' cancels the apply.
        If Not (0 <= Val(txtStartHour.Text) AndAlso Val(txtStartHour.Text) <= 23) Then
            isError = True
        ElseIf Not (0 <= Val(txtEndHour.Text) AndAlso Val(txtEndHour.Text) <= 23) Then
            isError = True
        ElseIf Not (0 <= Val(txtStartMinute.Text) AndAlso Val(txtStartMinute.Text) <= 59) Then
            isError = True
        ElseIf Not (0 <= Val(txtEndMinute.Text) AndAlso Val(txtEndMinute.Text) <= 59) Then
            isError = True
        End If
        If isError Then
            MessageBox.Show("作業時間の設定を確認して下さい。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim serviceDay As DateTime = dtpMealServiceDay.Value
        ' CInt rounds the Val result, so "8.6" passes the range check and becomes hour 9.
        Dim startDateTime As New DateTime(serviceDay.Year, serviceDay.Month, serviceDay.Day,
                                    CInt(Val(txtStartHour.Text)), CInt(Val(txtStartMinute.Text)), 0)
        Dim endDateTime As New DateTime(serviceDay.Year, serviceDay.Month, serviceDay.Day,
                                    CInt(Val(txtEndHour.Text)), CInt(Val(txtEndMinute.Text)), 0)
        Dim timeDisplayInterval As Integer = CInt(Val(cmbTimeDisplayInterval.Text))
        ' Both times fall on the same day. For example, 08:00 to 09:30 gives 90 minutes, so an
        ' interval of 30 passes and 120 fails. If the end is before the start, the span is
        ' negative and any interval above it fails.
        Dim WorkTimeDifferenceMinutes As TimeSpan = endDateTime - startDateTime
        Dim DoubleDiffTotalMinuites = CDbl(WorkTimeDifferenceMinutes.TotalMinutes)
        If timeDisplayInterval > (DoubleDiffTotalMinuites) Then
            MessageBox.Show("作業時間または作業時刻間隔の設定を確認して下さい。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Reached only after validation passes, so cancelling here leaves both flags set for the
        ' next try.
        If IsDeletedRowdata = True Then
            Dim result As DialogResult = MessageBox.Show("IDが関連付いている情報が削除されています。" & vbCrLf &
                                                         "工程表及び動線図で関連している情報が削除されますが、本当に適用しますか？",
                                                         "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.No Then
                Exit Sub
            End If
        End If
        ' Both flags are cleared just before the apply, which can switch tabs. Exiting early on a
        ' warning or a "No" keeps them set.
        IsDeletedRowdata = False
        IsChanged = False
        StartUp.MSP.ApplyBasicInfomation()
        ' The apply can move the work times. When they differ from what this method built, the
        ' four boxes are refilled from HinagataInfo and the longer message explains the change.
        If startDateTime <> StartUp.MSP.KTH.HinagataInfo.WorkTime_Start OrElse
            endDateTime <> StartUp.MSP.KTH.HinagataInfo.WorkTime_End Then
            ' The Integer converts implicitly to text. The resulting TextChanged does not set
            ' IsChanged, because the apply button has focus, not the box.
            txtStartHour.Text = StartUp.MSP.KTH.HinagataInfo.WorkTime_Start.Hour
            txtStartMinute.Text = StartUp.MSP.KTH.HinagataInfo.WorkTime_Start.Minute
            txtEndHour.Text = StartUp.MSP.KTH.HinagataInfo.WorkTime_End.Hour
            txtEndMinute.Text = StartUp.MSP.KTH.HinagataInfo.WorkTime_End.Minute
            MessageBox.Show("基本情報の設定を適用しました。" & vbCrLf & vbCrLf &
                            "※過去の献立結合により、作業時間が変更になりました。",
                            My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("基本情報の設定を適用しました。",
                            My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Calls StartUp.MSP.SetUcBasicInfomation and reports the cancel; this method itself does not
    ''' touch IsChanged or IsDeletedRowdata.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        StartUp.MSP.SetUcBasicInfomation()
        MessageBox.Show("基本情報の変更をキャンセルしました。",
                            My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub dgvKondateStaff_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvKondateInfo.CellContentClick
    End Sub
    ''' <summary>
    ''' A row whose KondateID cell is empty or Nothing is deleted without asking, because
    ''' CStr(Nothing) gives "". For other rows, No cancels the delete and Yes marks
    ''' IsDeletedRowdata.
    ''' </summary>
    Private Sub dgvKondateStaff_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles dgvKondateInfo.UserDeletingRow
        If IsNothing(e.Row) Then Exit Sub
        Dim IdColumnIndex As Integer = dgvKondateInfo.Columns("KondateID").Index
        If CStr(e.Row.Cells(IdColumnIndex).Value) = "" Then
            Exit Sub
        End If
        Dim result As DialogResult = MessageBox.Show("工程表及び動線図で使用している情報を削除しようとしています。" & vbCrLf &
                                                     "本当にこの行を削除しますか？",
                                                     "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.No Then
            e.Cancel = True
        Else
            IsDeletedRowdata = True
        End If
    End Sub

    Private Sub dgvKondateStaff_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvKondateInfo.CellClick
        ' Header clicks give negative indexes and are skipped, so only data cells in the
        ' KondateHistoryButton column open the window.
        If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 AndAlso
                dgvKondateInfo.Columns(e.ColumnIndex).Name = "KondateHistoryButton" Then
            If Not IsNothing(Me.frmKondateHistory) Then
                Me.frmKondateHistory.Dispose()
                Me.frmKondateHistory = Nothing
            End If
            ' A fresh window is made on every click, pointing back to this control.
            Me.frmKondateHistory = New frmKondateHistory
            Me.frmKondateHistory.Owner = StartUp.FrmMain
            Me.frmKondateHistory.UcBasicInformation = Me
            StartUp.MSP.KHS.CheckExistsFile()
            ' The sort is set on the table's own DefaultView, and that view is bound directly, so
            ' the newest service days come first.
            StartUp.MSP.KHS.DT_KondateHistory.DefaultView.Sort = "[MealServiceDay] DESC"
            Me.frmKondateHistory.DGV.DataSource = StartUp.MSP.KHS.DT_KondateHistory.DefaultView
            Me.frmKondateHistory.DGV_KondateStuffs = dgvKondateInfo
            Dim irow As Integer = e.RowIndex
            ' The new-row placeholder has no menu text, so its filter starts empty. Any other row
            ' filters by its Kondate cell.
            If dgvKondateInfo.Rows(irow).IsNewRow = False Then
                Dim ColumnIndexKondate As Integer = dgvKondateInfo.Columns("Kondate").Index
                Me.frmKondateHistory.txtKondateFilter.Text = CStr(dgvKondateInfo.Rows(irow).Cells(ColumnIndexKondate).Value)
            Else
                Me.frmKondateHistory.txtKondateFilter.Text = ""
            End If
            Me.frmKondateHistory.SetFilter(Me.frmKondateHistory.txtKondateFilter.Text)
            Me.frmKondateHistory.Show()
        End If
    End Sub

    Private Sub dgvKondateStaff_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvKondateInfo.CellFormatting
        ' The placeholder row has no value for the button cell, so ".." is supplied as its
        ' caption.
        If dgvKondateInfo.Columns(e.ColumnIndex).Name = "KondateHistoryButton" AndAlso dgvKondateInfo.Rows(e.RowIndex).IsNewRow Then
            e.Value = ".."
        End If
    End Sub
    Private Sub txtTitle_TextChanged(sender As Object, e As EventArgs) Handles txtTitle.TextChanged
        ' The Focused check separates typing from code that fills the box, such as the refill
        ' after an apply.
        If txtTitle.Focused Then
            IsChanged = True
        End If
    End Sub

    Private Sub dtpMealServiceDay_ValueChanged(sender As Object, e As EventArgs) Handles dtpMealServiceDay.ValueChanged
        If dtpMealServiceDay.Focused Then
            IsChanged = True
        End If
    End Sub

    Private Sub txtStartHour_TextChanged(sender As Object, e As EventArgs) Handles txtStartHour.TextChanged
        If txtStartHour.Focused Then
            IsChanged = True
        End If
    End Sub

    Private Sub txtStartMinute_TextChanged(sender As Object, e As EventArgs) Handles txtStartMinute.TextChanged
        If txtStartMinute.Focused Then
            IsChanged = True
        End If
    End Sub

    Private Sub txtEndHour_TextChanged(sender As Object, e As EventArgs) Handles txtEndHour.TextChanged
        If txtEndHour.Focused Then
            IsChanged = True
        End If
    End Sub

    Private Sub txtEndMinute_TextChanged(sender As Object, e As EventArgs) Handles txtEndMinute.TextChanged
        If txtEndMinute.Focused Then
            IsChanged = True
        End If
    End Sub

    Private Sub cmbTimeDisplayInterval_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTimeDisplayInterval.SelectedIndexChanged
        If cmbTimeDisplayInterval.Focused Then
            IsChanged = True
        End If
    End Sub

    Private Sub dgvKondateInfo_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvKondateInfo.CellValueChanged
        If dgvKondateInfo.Focused Then
            IsChanged = True
        End If
    End Sub

    Private Sub DataGridView1_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvKondateInfo.CurrentCellDirtyStateChanged
    End Sub

    Private Sub btnDeleteRow_Click(sender As Object, e As EventArgs) Handles btnDeleteRow.Click
        ' The new-row placeholder cannot be removed, so it is skipped. A row with an ID is removed
        ' only after Yes, which also sets IsDeletedRowdata; a row without an ID is removed at
        ' once.
        For Each row As DataGridViewRow In dgvKondateInfo.SelectedRows
            If row.IsNewRow Then Continue For
            Dim IdColumnIndex As Integer = dgvKondateInfo.Columns("KondateID").Index
            If CStr(row.Cells(IdColumnIndex).Value) <> "" Then
                Dim result As DialogResult = MessageBox.Show("工程表及び動線図で使用している情報を削除しようとしています。" & vbCrLf &
                                                             "本当にこの行を削除しますか？",
                                                             "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    IsDeletedRowdata = True
                    dgvKondateInfo.Rows.Remove(row)
                End If
            Else
                dgvKondateInfo.Rows.Remove(row)
            End If
        Next
    End Sub

    Private Sub btnInsertRow_Click(sender As Object, e As EventArgs) Handles btnInsertRow.Click
        ' By default the row goes just above the new-row placeholder. For example, three data rows
        ' plus the placeholder make Count 4, so the index is 3. If a real row is selected, the
        ' blank row is inserted above it instead.
        Dim insertRowIndex As Integer = dgvKondateInfo.Rows.Count - 1
        If dgvKondateInfo.SelectedCells.Count > 0 Then
            Dim rowindex As Integer = dgvKondateInfo.SelectedCells(0).RowIndex
            If dgvKondateInfo.Rows(rowindex).IsNewRow = False Then
                insertRowIndex = rowindex
            End If
        End If
        Dim KondateID As String = ""
        Dim Kondate As String = ""
        Dim Shokuzai As String = ""
        Dim Staffs As String = ""
        Dim IsAllergyFriendly As Boolean = False
        Dim ReferenceFilePath As String = ""
        dgvKondateInfo.Rows.Insert(insertRowIndex, 1)
        ' SetValues fills cells in column order: ID, Kondate, Shokuzai, Staffs, the allergy flag,
        ' Nothing for the sixth column, then the reference path, so the order must match the
        ' grid's columns.
        dgvKondateInfo.Rows(insertRowIndex).SetValues(KondateID, Kondate, Shokuzai, Staffs, IsAllergyFriendly, Nothing, ReferenceFilePath)

    End Sub
End Class
