''' <summary>
''' Lets the user edit a grid whose columns with "Color" in their name hold colors as hex text.
''' Clicking such a cell opens a color picker and stores both the cell's back color and its hex
''' text. Each time a cell is formatted, its color is read back from that text and a readable text
''' color is chosen. New rows get a black BackColor and a checked IsLegendItem, set either by
''' DefaultValuesNeeded or when the row is entered.
''' </summary>
Public Class frmSetKuikiDefine


    Private Sub dgvdgvKuikiDefine_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvKuikiDefine.CellContentClick


        ' Matches every column whose name contains "Color", and skips header clicks (RowIndex -1).
        If dgvKuikiDefine.Columns(e.ColumnIndex).Name.IndexOf("Color") > -1 _
            AndAlso e.RowIndex > -1 Then


            Dim cn = dgvKuikiDefine.Columns(e.ColumnIndex).Name

            Dim sColor = dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.BackColor
            ' The picker opens on the cell's current color.
            ColorDialog1.Color = sColor
            If ColorDialog1.ShowDialog() = DialogResult.OK Then

                dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.BackColor = ColorDialog1.Color
                ' CellFormatting rebuilds the back color from this text, so the style and the text
                ' must be set together.
                dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Value = GetHexColor_fromColor(ColorDialog1.Color)
                ' 編集中のセルにも新しい値を映す（映さないと、セルを離れたときに古い値が書き戻される）
                dgvKuikiDefine.RefreshEdit()
            End If

        End If

    End Sub

    Private Sub dgvLabelDefine_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvKuikiDefine.CellFormatting
        If dgvKuikiDefine.Columns(e.ColumnIndex).Name.IndexOf("Color") > -1 Then

            Dim cn = dgvKuikiDefine.Columns(e.ColumnIndex).Name
            Dim sc As Color
            ' The new row has no stored text yet, so its color comes from the style and is written
            ' back as text; only BackColor is forced to black here.
            If dgvKuikiDefine.Rows(e.RowIndex).IsNewRow Then

                If cn = "BackColor" Then
                    dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.BackColor = Color.Black
                End If
                sc = dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.BackColor
                ' An unset style color has alpha 0, so white is used instead.
                If sc.A = 0 Then sc = Color.White

                dgvKuikiDefine(e.ColumnIndex, e.RowIndex).Value = GetHexColor_fromColor(sc)

            Else
                sc = GetColor_fromHexColor(CStr(dgvKuikiDefine(e.ColumnIndex, e.RowIndex).Value))

            End If

            dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.BackColor = sc
            ' A brightness below 0.5, such as black at 0, gets white text.
            If sc.GetBrightness() < 0.5 Then
                '暗い場合
                dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.ForeColor = Color.White
            Else
                '明るい場合
                dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.ForeColor = Color.Black
            End If

            ' Selection colors copy the normal ones, so a selected cell still shows its color.
            dgvKuikiDefine(e.ColumnIndex, e.RowIndex).Style.SelectionBackColor = dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.BackColor
            dgvKuikiDefine(e.ColumnIndex, e.RowIndex).Style.SelectionForeColor = dgvKuikiDefine.Rows(e.RowIndex).Cells(cn).Style.ForeColor

        End If
    End Sub

    Private Sub frmSetKuikiDefine_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    End Sub

    Private Sub dgvKuikiDefine_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles dgvKuikiDefine.DefaultValuesNeeded


        e.Row.Cells("BackColor").Value = "#FF000000"
        e.Row.Cells("BackColor").Style.BackColor = GetColor_fromHexColor(CStr(e.Row.Cells("BackColor").Value))
        e.Row.Cells("IsLegendItem").Value = True


    End Sub

    Private Sub dgvKuikiDefine_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvKuikiDefine.RowEnter
        ' Mono raises no DefaultValuesNeeded, so the new row also gets its defaults when it is entered.
        If dgvKuikiDefine.Rows(e.RowIndex).IsNewRow Then
            ' Calling the handler directly gives the same defaults as DefaultValuesNeeded.
            dgvKuikiDefine_DefaultValuesNeeded(sender, New DataGridViewRowEventArgs(dgvKuikiDefine.Rows(e.RowIndex)))
        End If
    End Sub
End Class
