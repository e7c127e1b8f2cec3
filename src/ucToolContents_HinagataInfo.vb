' Supplies the tool panel section that edits the sheet's header settings through a modal dialog.
' SetParent docks the control into a ucToolItem's child panel and grows that item's expanded
' height. The create button fills the dialog from CNF and DOC defaults when the sheet is new, or
' from the stored HinagataInfo otherwise. On OK it writes the dialog back into HinagataInfo, saves
' the times and interval as new defaults, rebuilds DT_KondateStaffs and DT_DsnKondate, clears the
' new flag and refreshes the layout.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class ucToolContents_HinagataInfo

    Private _ButtonText As String

    Private _ParentToolItem As ucToolItem

    Private Sub ucToolContents_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Public Sub SetParent(ParentToolItem As ucToolItem)
        '' ボタンを追加する
        _ParentToolItem = ParentToolItem

        Me.Parent = ParentToolItem.pnlChildren

        Me.Visible = True
        ' Growing ExpandHeight by this control's height lets the parent item's expanded size
        ' include the newly docked contents.
        ParentToolItem.ExpandHeight += Me.Height
    End Sub

    Private Sub btnCreateNew_Click(sender As Object, e As EventArgs) Handles btnCreateNew.Click
        Using FRM As New frmHinagartaInfo
            With StartUp.MSP.KTH.HinagataInfo
                Dim DDK As MSP_DousenDefine_Kondate = StartUp.MSP.DSZ.DousenDefine_Kondate

                ' A new sheet takes its defaults from DOC and CNF; a sheet already set up shows
                ' its own stored values and its Kondate/Staffs rows.
                If .IsNew Then
                    '' フォームに設定をセットする
                    FRM.txtTitle.Text = StartUp.MSP.DOC.ShisetsuName & " 給食作業工程表"
                    FRM.dtpMealServiceDay.Value = StartUp.MSP.DOC.MealServiceDay

                    FRM.txtStartHour.Text = StartUp.MSP.CNF.WorkStartTime.Hour
                    ' Minutes are zero-padded and hours are not, e.g. 8:05 shows as "8" and "05".
                    FRM.txtStartMinute.Text = Format(StartUp.MSP.CNF.WorkStartTime.Minute, "00")
                    FRM.txtEndHour.Text = StartUp.MSP.CNF.WorkEndTime.Hour
                    FRM.txtEndMinute.Text = Format(StartUp.MSP.CNF.WorkEndTime.Minute, "00")

                    ' The interval is matched against item text, e.g. 30 looks for "30分"; if no
                    ' item has that text, the first item is selected.
                    Dim idx As Integer = FRM.cmbTimeDisplayInterval.Items.IndexOf(StartUp.MSP.CNF.TimeDisplayInterval & "分")
                    If idx > -1 Then
                        FRM.cmbTimeDisplayInterval.SelectedIndex = idx
                    Else
                        FRM.cmbTimeDisplayInterval.SelectedIndex = 0
                    End If
                Else

                    '' フォームに設定をセットする
                    FRM.txtTitle.Text = .Title
                    FRM.dtpMealServiceDay.Value = .MealServiceDay

                    FRM.txtStartHour.Text = .WorkTime_Start.Hour
                    FRM.txtStartMinute.Text = Format(.WorkTime_Start.Minute, "00")
                    FRM.txtEndHour.Text = .WorkTime_End.Hour
                    FRM.txtEndMinute.Text = Format(.WorkTime_End.Minute, "00")

                    Dim idx As Integer = FRM.cmbTimeDisplayInterval.Items.IndexOf(.TimeDisplayInterval & "分")
                    If idx > -1 Then
                        FRM.cmbTimeDisplayInterval.SelectedIndex = idx
                    Else
                        FRM.cmbTimeDisplayInterval.SelectedIndex = 0
                    End If

                    ' Each stored row becomes a grid row, with cells found by column name so the
                    ' grid's column order does not matter.
                    For Each DR As DataRow In .DT_KondateStaffs.Rows
                        Dim DGVRow As New DataGridViewRow
                        Dim cellIdx As Integer
                        DGVRow.CreateCells(FRM.dgvKondateStaff)

                        cellIdx = FRM.dgvKondateStaff.Columns("Kondate").Index
                        DGVRow.Cells(cellIdx).Value = DR("Kondate").ToString
                        cellIdx = FRM.dgvKondateStaff.Columns("Staffs").Index
                        DGVRow.Cells(cellIdx).Value = DR("Staffs").ToString
                        FRM.dgvKondateStaff.Rows.Add(DGVRow)
                    Next

                End If

                ' Nothing in HinagataInfo, CNF or the tables is changed unless the dialog returns
                ' OK.
                If FRM.ShowDialog = DialogResult.OK Then
                    '' 様式情報を初期化する
                    .Initialize()
                    DDK.Initialize()

                    .Title = FRM.txtTitle.Text
                    Dim findate As DateTime = FRM.dtpMealServiceDay.Value
                    ' Val turns empty or non-numeric text into 0; an hour above 23 or a minute
                    ' above 59 makes the DateTime constructor throw.
                    Dim fWorkStart As DateTime = New DateTime(findate.Year, findate.Month, findate.Day, Val(FRM.txtStartHour.Text), Val(FRM.txtStartMinute.Text), 0)
                    Dim fWorkEnd As DateTime = New DateTime(findate.Year, findate.Month, findate.Day, Val(FRM.txtEndHour.Text), Val(FRM.txtEndMinute.Text), 0)
                    .MealServiceDay = findate
                    ' Copying the day to DOC makes it the default that the IsNew branch shows next
                    ' time.
                    StartUp.MSP.DOC.MealServiceDay = findate
                    .WorkTime_Start = fWorkStart
                    .WorkTime_End = fWorkEnd
                    ' Strips the unit suffix, e.g. "15分" becomes 15.
                    .TimeDisplayInterval = Val(FRM.cmbTimeDisplayInterval.Text.Replace("分", ""))

                    '' 初期値として保存する
                    StartUp.MSP.CNF.WorkStartTime = .WorkTime_Start
                    StartUp.MSP.CNF.WorkEndTime = .WorkTime_End
                    StartUp.MSP.CNF.TimeDisplayInterval = .TimeDisplayInterval
                    ' Save persists the times and interval so the IsNew branch offers them the
                    ' next time a sheet is created.
                    StartUp.MSP.CNF.Save()

                    For Each DGVR As DataGridViewRow In FRM.dgvKondateStaff.Rows
                        ' The grid's placeholder row for new entries holds no data and is skipped.
                        If DGVR.IsNewRow Then
                            '' Do Nothing
                        Else
                            Dim DR As DataRow = .DT_KondateStaffs.NewRow
                            Dim DRDD As DataRow = DDK.DT_DsnKondate.NewRow

                            For Each DGVC As DataGridViewColumn In FRM.dgvKondateStaff.Columns
                                ' Empty cells are stored as "" rather than left null.
                                If IsNothing(DGVR.Cells(DGVC.Name).Value) Then
                                    DR(DGVC.Name) = ""
                                Else
                                    If DGVC.Name = "Staffs" Then
                                        ' Staffs accepts the Japanese comma as a separator and is
                                        ' stored with ASCII commas, e.g. "A、B" becomes "A,B".
                                        DR(DGVC.Name) = DGVR.Cells(DGVC.Name).Value.ToString.Replace("、", ",")
                                    Else
                                        DR(DGVC.Name) = DGVR.Cells(DGVC.Name).Value
                                    End If
                                End If
                            Next
                            .DT_KondateStaffs.Rows.Add(DR)

                            ' Each new definition row gets its own ID from GetNewID before it is
                            ' added.
                            DRDD.Item("Kondate_ID") = StartUp.MSP.DSZ.DousenDefine_Kondate.GetNewID
                            DDK.DT_DsnKondate.Rows.Add(DRDD)
                            DRDD.Item("Kondate") = DR.Item("Kondate")
                        End If
                    Next

                    ' The definition table is emptied and refilled from DT_KondateStaffs through
                    ' AddDR, which also carries each row's IsAllergyFriendly value, so the rows
                    ' added in the loop above do not remain.
                    StartUp.MSP.DSZ.DousenDefine_Kondate.DT_DsnKondate.Rows.Clear()

                    For Each KDR As DataRow In .DT_KondateStaffs.Rows
                        Dim Kondate As String = KDR.Item("Kondate").ToString
                        ' The column's text is converted to Boolean, so it has to read as a
                        ' Boolean value such as "True" or "False".
                        Dim IsAllergyFriendly As Boolean = KDR.Item("IsAllergyFriendly").ToString
                        StartUp.MSP.DSZ.DousenDefine_Kondate.AddDR(Kondate, IsAllergyFriendly)
                    Next

                    '' 新規作成フラグ：偽

                    .IsNew = False

                    ' The layout is refreshed only after every table and flag is updated, so it
                    ' draws the new settings.
                    StartUp.MSP.KTH.Layout.RefreshKouteihyou()

                End If
            End With
        End Using


    End Sub
End Class
