' Manages two grids of line definitions, dgvKondateDefine and dgvShokuzaiDefine, whose colour
' columns store a hex colour string as the cell value. CellFormatting turns that string into the
' cell's back colour each time the cell is drawn, and CellContentClick writes a picked colour back
' as hex. DefaultValuesNeeded fills new rows with an index-based colour, width "2" and a per-grid
' line style. btnInputShokuzai_Click sends the Shokuzai column to frmInputShokuzai as one text
' line per row, then writes the edited lines back row by row.
Imports System.Text

Public Class frmSetDousenDefine
    ''' <summary>
    ''' Handles only columns whose name contains "Color", and skips the header row because RowIndex
    ''' is -1 there. The dialog opens on the cell's current colour, and Cancel leaves the cell
    ''' unchanged.
    ''' </summary>
    Private Sub dgvKondateDefine_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvKondateDefine.CellContentClick
        If dgvKondateDefine.Columns(e.ColumnIndex).Name.IndexOf("Color") > -1 AndAlso e.RowIndex > -1 Then
            Dim targetColumnName As String = dgvKondateDefine.Columns(e.ColumnIndex).Name
            Dim defColor As Color = dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor
            ColorDialog1.Color = defColor
            If ColorDialog1.ShowDialog() = DialogResult.OK Then
                dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor = ColorDialog1.Color
                ' The hex value must be updated, not just the style, because CellFormatting
                ' rebuilds the back colour of existing rows from this value.
                dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Value = General_Graphics.GetHexColor_fromColor(ColorDialog1.Color)
                ' 編集中のセルにも新しい値を映す（映さないと、セルを離れたときに古い値が書き戻される）
                dgvKondateDefine.RefreshEdit()
            End If
        End If
    End Sub

    Private Sub dgvKondateDefine_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvKondateDefine.CellFormatting
        If dgvKondateDefine.Columns(e.ColumnIndex).Name.IndexOf("Color") > -1 Then
            Dim targetColumnName As String = dgvKondateDefine.Columns(e.ColumnIndex).Name
            Dim pickedColor As Color
            ' The new-row placeholder has no stored value, so its colour comes from the style. An
            ' unset style colour has alpha 0 and is shown as white, then stored as hex so the
            ' placeholder displays a value.
            If dgvKondateDefine.Rows(e.RowIndex).IsNewRow Then
                pickedColor = dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor
                If pickedColor.A = 0 Then
                    pickedColor = Color.White
                End If
                dgvKondateDefine(e.ColumnIndex, e.RowIndex).Value = General_Graphics.GetHexColor_fromColor(pickedColor)
            Else
                ' Existing rows always take their colour from the stored hex text, so any style
                ' set elsewhere is overwritten here.
                pickedColor = General_Graphics.GetColor_fromHexColor(CType(dgvKondateDefine(e.ColumnIndex, e.RowIndex).Value, String))
            End If
            dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor = pickedColor
            ' GetBrightness is HSL lightness from 0 to 1. Yellow (255,255,0) gives (1+0)/2 = 0.5,
            ' so it gets white text, while white at 1.0 gets black.
            If pickedColor.GetBrightness <= 0.5 Then
                dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.ForeColor = Color.White
            Else
                dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.ForeColor = Color.Black
            End If
            ' Copying the colours into the selection style keeps a selected cell showing its own
            ' colour instead of the grid highlight.
            dgvKondateDefine(e.ColumnIndex, e.RowIndex).Style.SelectionBackColor = dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor
            dgvKondateDefine(e.ColumnIndex, e.RowIndex).Style.SelectionForeColor = dgvKondateDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.ForeColor
        End If
    End Sub

    ''' <summary>
    ''' Same colour picking as the Kondate grid, applied to the Shokuzai grid.
    ''' </summary>
    Private Sub dgvShokuzaiDefine_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvShokuzaiDefine.CellContentClick
        If dgvShokuzaiDefine.Columns(e.ColumnIndex).Name.IndexOf("Color") > -1 AndAlso e.RowIndex > -1 Then
            Dim targetColumnName As String = dgvShokuzaiDefine.Columns(e.ColumnIndex).Name
            Dim defColor As Color = dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor
            ColorDialog1.Color = defColor
            If ColorDialog1.ShowDialog() = DialogResult.OK Then
                dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor = ColorDialog1.Color
                dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Value = General_Graphics.GetHexColor_fromColor(ColorDialog1.Color)
                ' 編集中のセルにも新しい値を映す（映さないと、セルを離れたときに古い値が書き戻される）
                dgvShokuzaiDefine.RefreshEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the Kondate formatting, so a change to one handler should be made to both.
    ''' </summary>
    Private Sub dgvShokuzaiDefine_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvShokuzaiDefine.CellFormatting
        If dgvShokuzaiDefine.Columns(e.ColumnIndex).Name.IndexOf("Color") > -1 Then
            Dim targetColumnName As String = dgvShokuzaiDefine.Columns(e.ColumnIndex).Name
            Dim pickedColor As Color
            If dgvShokuzaiDefine.Rows(e.RowIndex).IsNewRow Then
                pickedColor = dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor
                If pickedColor.A = 0 Then
                    pickedColor = Color.White
                End If
                dgvShokuzaiDefine(e.ColumnIndex, e.RowIndex).Value = General_Graphics.GetHexColor_fromColor(pickedColor)
            Else
                pickedColor = General_Graphics.GetColor_fromHexColor(CType(dgvShokuzaiDefine(e.ColumnIndex, e.RowIndex).Value, String))
            End If
            dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor = pickedColor
            If pickedColor.GetBrightness <= 0.5 Then
                dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.ForeColor = Color.White
            Else
                dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.ForeColor = Color.Black
            End If
            dgvShokuzaiDefine(e.ColumnIndex, e.RowIndex).Style.SelectionBackColor = dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.BackColor
            dgvShokuzaiDefine(e.ColumnIndex, e.RowIndex).Style.SelectionForeColor = dgvShokuzaiDefine.Rows(e.RowIndex).Cells(targetColumnName).Style.ForeColor
        End If
    End Sub

    Private Sub frmSetDousenDefine_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Runs when the user starts a new row. The colour is chosen by row index, so the row at index
    ''' n gets the n-th default colour. Width is stored as the string "2".
    ''' </summary>
    Private Sub dgvKondateDefine_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles dgvKondateDefine.DefaultValuesNeeded
        e.Row.Cells("Kondate_LineColor").Value = StartUp.MSP.DSZ.Layout.GetDefaultIndexHexColor(e.Row.Index)
        e.Row.Cells("Kondate_LineColor").Style.BackColor = General_Graphics.GetColor_fromHexColor(CType(e.Row.Cells("Kondate_LineColor").Value, String))
        e.Row.Cells("Kondate_LineWidth").Value = "2"
        e.Row.Cells("Kondate_LineStyle").Value = "破線"
    End Sub

    ''' <summary>
    ''' Differs from the Kondate defaults only in the line style, "実線" instead of "破線".
    ''' </summary>
    Private Sub dgvShokuzaiDefine_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles dgvShokuzaiDefine.DefaultValuesNeeded
        e.Row.Cells("Shokuzai_LineColor").Value = StartUp.MSP.DSZ.Layout.GetDefaultIndexHexColor(e.Row.Index)
        e.Row.Cells("Shokuzai_LineColor").Style.BackColor = General_Graphics.GetColor_fromHexColor(CType(e.Row.Cells("Shokuzai_LineColor").Value, String))
        e.Row.Cells("Shokuzai_LineWidth").Value = "2"
        e.Row.Cells("Shokuzai_LineStyle").Value = "実線"
    End Sub

    Private Sub btnInputShokuzai_Click(sender As Object, e As EventArgs) Handles btnInputShokuzai.Click
        ' The Using block disposes the input form once it has been read.
        Using fisz As New frmInputShokuzai()
            Dim listText As New StringBuilder
            Dim isFirstRow As Boolean = True
            ' Rows with an empty or DBNull Shokuzai value still produce a line, so each line's
            ' position equals its row index. The separator goes before every row except the first,
            ' so the text has no trailing CRLF.
            For Each sRow As DataGridViewRow In dgvShokuzaiDefine.Rows
                If sRow.IsNewRow = False Then
                    If Not isFirstRow Then
                        listText.Append(Chr(13) & Chr(10))
                    End If
                    isFirstRow = False
                    If sRow.Cells("Shokuzai").Value IsNot Nothing AndAlso Not IsDBNull(sRow.Cells("Shokuzai").Value) Then
                        listText.Append(sRow.Cells("Shokuzai").Value.ToString)
                    End If
                End If
            Next
            fisz.TextBox1.Text = listText.ToString
            If fisz.ShowDialog = DialogResult.OK Then
                ' StringSplitOptions.None keeps blank lines, so each blank line still overwrites a
                ' row with empty text.
                Dim listRows() As String = fisz.TextBox1.Text.Split({Chr(13) & Chr(10)}, StringSplitOptions.None)
                Dim sRowText As String
                Dim targetDGVRow As DataGridViewRow
                Dim targetColumnIndex As Integer
                ' Line i is written to row i. Existing rows are overwritten, and rows past the
                ' last line are left as they are.
                For i As Integer = 0 To listRows.Length - 1
                    sRowText = listRows(i)
                    ' A row is added when i reaches the new-row placeholder or goes past the end.
                    ' For example, with 3 data rows plus the placeholder (Count 4) and 5 lines,
                    ' i=3 adds a row before the placeholder, and i=4 hits the placeholder again
                    ' and adds another.
                    If (dgvShokuzaiDefine.Rows.Count - 1 = i AndAlso dgvShokuzaiDefine.Rows(i).IsNewRow) OrElse dgvShokuzaiDefine.Rows.Count - 1 < i Then
                        targetDGVRow = New DataGridViewRow
                        targetDGVRow.CreateCells(dgvShokuzaiDefine)
                        dgvShokuzaiDefine.Rows.Add(targetDGVRow)
                    End If
                    ' Re-reading by index picks up either the existing row or the row just added,
                    ' since Add places it at index i.
                    targetDGVRow = dgvShokuzaiDefine.Rows(i)
                    targetColumnIndex = dgvShokuzaiDefine.Columns("Shokuzai").Index
                    targetDGVRow.Cells(targetColumnIndex).Value = sRowText
                    targetColumnIndex = dgvShokuzaiDefine.Columns("Shokuzai_LineColor").Index
                    ' Colour, width and style are reset for every imported line, which replaces
                    ' colours the user chose earlier. The colour follows the same index rule as
                    ' DefaultValuesNeeded.
                    targetDGVRow.Cells(targetColumnIndex).Value = StartUp.MSP.DSZ.Layout.GetDefaultIndexHexColor(targetDGVRow.Index)
                    targetColumnIndex = dgvShokuzaiDefine.Columns("Shokuzai_LineWidth").Index
                    targetDGVRow.Cells(targetColumnIndex).Value = "2"
                    targetColumnIndex = dgvShokuzaiDefine.Columns("Shokuzai_LineStyle").Index
                    targetDGVRow.Cells(targetColumnIndex).Value = "実線"
                Next
            End If
        End Using
    End Sub

End Class
