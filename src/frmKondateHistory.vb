''' <summary>
''' Shows past menu entries in the DGV grid, keeps its column layout fixed, and narrows it to menus
''' whose name contains a typed keyword. The apply button copies the selected history row into the
''' caller's DGV_KondateStuffs grid and then sets UcBasicInformation.IsChanged. The caller must
''' assign both public fields before that button is clicked. On load the form starts in reference
''' mode (index 0), which copies the entry's ID and file path. The other mode copies only the menu
''' text.
''' </summary>
Public Class frmKondateHistory
    Public UcBasicInformation As UcBasicInformation
    ''' <summary>
    ''' Target grid owned by the caller. The apply handler reads its current row and writes values
    ''' into it by column name and by column position.
    ''' </summary>
    Public DGV_KondateStuffs As DataGridView

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGV.CellContentClick

    End Sub

    ''' <summary>
    ''' The DataSourceChanged handler also runs on this event, so together they hide column 0 and
    ''' set every column's layout by its name.
    ''' </summary>
    Private Sub DGV_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DGV.DataBindingComplete
        If DGV.Columns.Count > 0 Then
            DGV.Columns(0).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on both events, so the formatting is applied again after every rebind. Every column
    ''' becomes read-only and unsortable, and only the five named columns below stay visible.
    ''' </summary>
    Private Sub DGV_DataSourceChanged(sender As Object, e As EventArgs) Handles DGV.DataSourceChanged, DGV.DataBindingComplete

        For Each col As DataGridViewColumn In DGV.Columns
            col.ReadOnly = True
            col.SortMode = DataGridViewColumnSortMode.NotSortable
            Select Case col.Name
                Case "KondateID"
                    col.Visible = False
                Case "Kondate"
                    col.HeaderText = "献立"
                    col.Width = 180
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case "Shokuzai"
                    col.HeaderText = "食材"
                    col.Width = 180
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case "Stuffs"
                    col.HeaderText = "担当者"
                    col.Width = 180
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case "MealServiceDay"
                    col.HeaderText = "配給日"
                    col.Width = 180
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case "FilePath"
                    col.HeaderText = "ファイル"
                    col.Width = 180
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                ' Any column whose name is not listed stays hidden, so a new data column needs its
                ' own case here before it will show.
                Case Else
                    col.Visible = False
            End Select
        Next

    End Sub

    Private Sub txtKondateFilter_TextChanged(sender As Object, e As EventArgs) Handles txtKondateFilter.TextChanged
        ' Only typing by the user refilters. Text set from code does not, so such callers must
        ' call SetFilter themselves.
        If txtKondateFilter.Focused Then
            SetFilter(txtKondateFilter.Text)
        End If
    End Sub

    ''' <summary>
    ''' Builds a contains-match RowFilter on the Kondate column. DGV.DataSource must be a DataView
    ''' for the cast to work. A Nothing keyword is treated like an empty one.
    ''' </summary>
    Public Sub SetFilter(TargetKeyword As String)
        Dim dt As DataView = DGV.DataSource
        Dim Escaped As New System.Text.StringBuilder()
        If TargetKeyword IsNot Nothing Then
            For Each ch As Char In TargetKeyword
                Select Case ch
                    ' Brackets, * and % have special meaning in DataView LIKE patterns, so each is
                    ' wrapped in brackets to match literally. For example, "a*b" becomes "a[*]b".
                    Case "["c, "]"c, "*"c, "%"c
                        Escaped.Append("[").Append(ch).Append("]")
                    ' Doubling keeps the quote inside the string literal: "O'x" becomes "O''x".
                    Case "'"c
                        Escaped.Append("''")
                    Case Else
                        Escaped.Append(ch)
                End Select
            Next
        End If
        dt.RowFilter = ""
        ' For example, the keyword "鮭" gives [Kondate] LIKE '*鮭*', which matches any menu name
        ' containing it.
        dt.RowFilter = "[Kondate] LIKE '*" & Escaped.ToString() & "*'"
    End Sub

    Private Sub btnAddKondate_Click(sender As Object, e As EventArgs) Handles btnApplayKondate.Click
        If DGV.CurrentCell IsNot Nothing AndAlso DGV.CurrentCell.RowIndex > -1 Then

            Dim ReferenceType As Integer = cmbReferenceType.SelectedIndex
            ' The default destination is the target grid's current row, which may be its new-row
            ' placeholder.
            Dim TargetIndex As Integer = DGV_KondateStuffs.CurrentCell.RowIndex

            Dim KondateRowIndex As Integer = DGV.CurrentCell.RowIndex

            'セル選択を強制変更して、一応行選択を行っておく
            DGV.CurrentCell = Nothing
            DGV.CurrentCell = DGV.Rows(KondateRowIndex).Cells(1)
            DGV.Rows(KondateRowIndex).Selected = True

            Dim Row As DataGridViewRow = DGV.SelectedRows(0)

            ' Values are read by position (0 ID, 1 menu, 2 ingredients, 3 staff, 4 allergy flag, 6
            ' file), so the bound source's column order must match. Column 5 is not read.
            Dim Kondate As String = Row.Cells(1).Value.ToString
            Dim Shokuzai As String = Row.Cells(2).Value.ToString
            Dim Staffs As String = Row.Cells(3).Value.ToString
            Dim IsAllergyFriend As Boolean = Row.Cells(4).Value
            Dim FilePath As String = Row.Cells(6).Value.ToString
            Dim ID As String = Row.Cells(0).Value.ToString


            ' In reference mode the target is scanned for a KondateID equal to the history ID,
            ' with empty cells compared as "". The first match decides the outcome: OK redirects
            ' the write to that row, and Cancel sets -1 so nothing is written.
            If ReferenceType = 0 Then
                ID = Row.Cells(0).Value.ToString
                For Each row0 As DataGridViewRow In DGV_KondateStuffs.Rows
                    If row0.IsNewRow = False Then
                        Dim ID0 As String
                        If IsNothing(row0.Cells("KondateID").Value) Then
                            ID0 = ""
                        Else
                            ID0 = row0.Cells("KondateID").Value.ToString
                        End If
                        If ID0 = ID Then
                            Dim res = MessageBox.Show("同じIDの献立が、既に存在しています。" & vbCrLf _
                                                      & "同じIDの献立に過去の献立の情報を適用しますか？", "警告", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
                            If res = DialogResult.OK Then
                                TargetIndex = row0.Index
                                Exit For
                            Else
                                TargetIndex = -1
                                Exit For
                            End If
                        End If
                    End If
                Next
            Else
                ' The info-only mode copies no ID and no reference file, so the plan row is not
                ' linked to the history entry.
                ID = ""
                FilePath = ""
            End If

            If TargetIndex > -1 Then

                ' The placeholder row is replaced by a real row added positionally. The sixth
                ' target column is left empty, so this order must follow the target grid's column
                ' layout.
                If DGV_KondateStuffs.Rows(TargetIndex).IsNewRow Then
                    DGV_KondateStuffs.Rows.Add(ID, Kondate, Shokuzai, Staffs, IsAllergyFriend, Nothing, FilePath)
                Else
                    ' In info-only mode the existing KondateID is kept, while the file path is
                    ' overwritten with "".
                    If ReferenceType = 0 Then
                        DGV_KondateStuffs.Rows(TargetIndex).Cells("KondateID").Value = ID
                    End If
                    DGV_KondateStuffs.Rows(TargetIndex).Cells("Kondate").Value = Kondate
                    DGV_KondateStuffs.Rows(TargetIndex).Cells("Shokuzai").Value = Shokuzai
                    DGV_KondateStuffs.Rows(TargetIndex).Cells("Staffs").Value = Staffs
                    DGV_KondateStuffs.Rows(TargetIndex).Cells("IsAllergyFriendly").Value = IsAllergyFriend
                    DGV_KondateStuffs.Rows(TargetIndex).Cells("ReferenceFilePath").Value = FilePath

                    ' The current cell is cleared and set again so the updated row becomes the
                    ' visible selection.
                    DGV_KondateStuffs.CurrentCell = Nothing
                    DGV_KondateStuffs.CurrentCell = DGV_KondateStuffs.Rows(TargetIndex).Cells(1)
                    DGV_KondateStuffs.Rows(TargetIndex).Selected = True
                End If

                ' Marks unsaved changes after either the add path or the update path.
                UcBasicInformation.IsChanged = True

            End If

        End If
    End Sub

    Private Sub AddRow(id As String, Kondate As String, shokuzai As String, Staffs As String, SaveFilePath As String)
        ' Adds a row only when a target grid has been assigned. The five values fill the first
        ' five columns in order.
        If IsNothing(DGV_KondateStuffs) = False Then
            DGV_KondateStuffs.Rows.Add(id, Kondate, shokuzai, Staffs, SaveFilePath)
        End If
    End Sub

    Private Sub frmKondateMerge_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Starts in reference mode so that applying copies the ID and the file path unless the
        ' user changes the mode.
        cmbReferenceType.SelectedIndex = 0
    End Sub
End Class
