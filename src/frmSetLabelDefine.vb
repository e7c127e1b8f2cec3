Public Class frmSetLabelDefine
  '
  '
  ' ラベル定義を設定するフォーム
  '
  '

  Private Sub dgvLabelDefine_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLabelDefine.CellContentClick

    Dim sColor As Color

    ' Only ForeColor, BackColor and LineColor contain "Color". A RowIndex of -1 is the header row.
    If (Me.dgvLabelDefine.Columns(e.ColumnIndex).Name.IndexOf("Color") > -1 AndAlso e.RowIndex > -1) Then

      Dim s As String = Me.dgvLabelDefine.Columns(e.ColumnIndex).Name
      ' The cell style colour seeds the dialog with the current swatch.
      sColor = Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Style.BackColor

      Me.ColorDialog1.Color = sColor

      If (Me.ColorDialog1.ShowDialog() = DialogResult.OK) Then
        Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Style.BackColor = Me.ColorDialog1.Color
        ' Style colour and hex value are set together to stay in step.
        Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Value = General_Graphics.GetHexColor_fromColor(Me.ColorDialog1.Color)
        ' 編集中のセルにも新しい値を映す（映さないと、セルを離れたときに古い値が書き戻される）
        Me.dgvLabelDefine.RefreshEdit()
      End If
    End If

  End Sub

  Private Sub dgvLabelDefine_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvLabelDefine.CellFormatting


    If (Me.dgvLabelDefine.Columns(e.ColumnIndex).Name.IndexOf("Color") > -1) Then

      Dim s As String = Me.dgvLabelDefine.Columns(e.ColumnIndex).Name
      Dim scolor As System.Drawing.Color

      ' The new-row placeholder has no stored value, so its cell style colour is shown as hex. An
      ' alpha of 0 means no colour was set, so white is used. Only the shown value is set: Mono reads
      ' a new-row cell back as empty, so writing its Value would count as a change and repaint it
      ' without end.
      If (Me.dgvLabelDefine.Rows(e.RowIndex).IsNewRow) Then
        scolor = Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Style.BackColor

        If (scolor.A = 0) Then
          scolor = System.Drawing.Color.White
        End If

        e.Value = General_Graphics.GetHexColor_fromColor(scolor)

      Else
        scolor = General_Graphics.GetColor_fromHexColor(Me.dgvLabelDefine(e.ColumnIndex, e.RowIndex).Value)
      End If

      Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Style.BackColor = scolor

      ' Below 0.5 brightness, white text keeps the hex string readable on the swatch.
      If (scolor.GetBrightness < 0.5) Then
        Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Style.ForeColor = System.Drawing.Color.White
      Else
        Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Style.ForeColor = System.Drawing.Color.Black
      End If

      ' Selection colours copy the swatch so a selected cell still shows its colour.
      Me.dgvLabelDefine(e.ColumnIndex, e.RowIndex).Style.SelectionBackColor = Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Style.BackColor
      Me.dgvLabelDefine(e.ColumnIndex, e.RowIndex).Style.SelectionForeColor = Me.dgvLabelDefine.Rows(e.RowIndex).Cells(s).Style.ForeColor
    End If

  End Sub

  Private Sub frmSetLabelDefine_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' Mono adds the new row while the grid is shown, and its first cell stays in edit with the empty
    ' value the new row had; the editor is refreshed so it keeps the default it was given.
    Me.dgvLabelDefine.RefreshEdit()
  End Sub

  Private Sub dgvLabelDefine_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles dgvLabelDefine.DefaultValuesNeeded

    ' These defaults match those used by the row insert button.
    e.Row.Cells("LabelType").Value = "楕円"
    e.Row.Cells("FontSize").Value = "6"
    e.Row.Cells("ForeColor").Value = "#FF000000"
    e.Row.Cells("BackColor").Value = "#FFFFFFFF"
    e.Row.Cells("LineWidth").Value = "1"
    e.Row.Cells("LineColor").Value = "#FF000000"

    e.Row.Cells("ForeColor").Style.BackColor = General_Graphics.GetColor_fromHexColor(e.Row.Cells("ForeColor").Value)
    e.Row.Cells("BackColor").Style.BackColor = General_Graphics.GetColor_fromHexColor(e.Row.Cells("BackColor").Value)
    e.Row.Cells("LineColor").Style.BackColor = General_Graphics.GetColor_fromHexColor(e.Row.Cells("LineColor").Value)


  End Sub

  Private Sub dgvLabelDefine_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLabelDefine.RowEnter
    ' Mono raises no DefaultValuesNeeded, so the new row also gets its defaults when it is entered.
    If (Me.dgvLabelDefine.Rows(e.RowIndex).IsNewRow) Then
      dgvLabelDefine_DefaultValuesNeeded(sender, New DataGridViewRowEventArgs(Me.dgvLabelDefine.Rows(e.RowIndex)))
    End If
  End Sub

  Private Sub btnDeleteRow_Click(sender As Object, e As EventArgs) Handles btnDeleteRow.Click
    Dim sResult As DialogResult
    Dim iID_Column As Integer

    For Each r As DataGridViewRow In Me.dgvLabelDefine.SelectedRows

      If (r.IsNewRow = False) Then

        iID_Column = Me.dgvLabelDefine.Columns("ID").Index

        ' A non-empty ID marks a row that already has a stored definition, so only those ask
        ' before removal.
        If (CStr(r.Cells(iID_Column).Value) <> "") Then

          sResult = MessageBox.Show("工程表のラベル定義情報を削除しようとしています。" & vbCrLf & "本当にこの行を削除しますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

          If (sResult = DialogResult.Yes) Then
                  Me.dgvLabelDefine.Rows.Remove(r)
              End If

        Else
          Me.dgvLabelDefine.Rows.Remove(r)

        End If

      End If
    Next

  End Sub

  Private Sub btnInsertRow_Click(sender As Object, e As EventArgs) Handles btnInsertRow.Click

    Dim iLastRowIndex As Integer = Me.dgvLabelDefine.Rows.Count - 1
    Dim iRowIndex As Integer

    If (Me.dgvLabelDefine.SelectedCells.Count > 0) Then

      iRowIndex = Me.dgvLabelDefine.SelectedCells.Item(0).RowIndex

      If (Me.dgvLabelDefine.Rows(iRowIndex).IsNewRow = False) Then
      End If

    End If

    Dim iID As Integer = 0
    Dim sID As String = ""
    Dim sLabelType As String = "楕円"
    Dim sLabelText As String = ""
    Dim sFontSize As String = "6"
    Dim sForeColor As String = "#FF000000"
    Dim sBackColor As String = "#FFFFFFFF"
    Dim iLineWidth As String = "1"
    Dim sLineColor As String = "#FF000000"

    With Me.dgvLabelDefine
      ' The first argument is the row index, so a new row always goes at the top. The rest fill
      ' the eight columns in order, and the empty ID lets it be deleted without confirmation.
      .Rows.Insert(iID, sID, sLabelType, sLabelText, sFontSize, sForeColor, sBackColor, iLineWidth, sLineColor)
    End With

  End Sub

End Class
