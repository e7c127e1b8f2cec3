''' <summary>
''' Blocks an OK close while the grid holds only its new-row placeholder, warning the user instead,
''' and opens a modal history form whose grid is bound to a shared data table's default view.
''' </summary>
Public Class frmHinagartaInfo
    Private Sub frmHinagartaInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmHinagartaInfo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' A single row with AllowUserToAddRows on is just the empty new-row slot, so no entry has
        ' been made yet.
        If DialogResult = DialogResult.OK AndAlso Me.dgvKondateStaff.Rows.Count = 1 AndAlso Me.dgvKondateStaff.AllowUserToAddRows Then
            '  献立とスタッフの入力がない場合は入力を促す
            e.Cancel = True
            MessageBox.Show(Me, "献立と担当者が未設定です。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub btnKondateMerge_Click(sender As Object, e As EventArgs) Handles btnKondateMerge.Click
        Using frmKondateHistory As New frmKondateHistory
            frmKondateHistory.DGV.DataSource = StartUp.MSP.KHS.DT_KondateHistory.DefaultView
            frmKondateHistory.ShowDialog()
        End Using

    End Sub
End Class
