''' <summary>
''' 工程表のラベル定義ダイアログ（ライセンス確認の後ろで、ラベル作成ツールから開く）
''' </summary>
Public Class LabelDefineTests

    ''' <summary>新規文書（ラベル定義は空）でラベル定義ダイアログを開き、onShown を行う</summary>
    Private Shared Sub WithDialog(onShown As Action(Of frmSetLabelDefine))
        ' The menu string leaves the label definition table empty when the dialog opens.
        TestHost.NewDocumentWithMenus("カレー|人参|田中")
        KouteihyouTests.During(Of frmSetLabelDefine)(Sub() TestHost.Click(StartUp.FrmMain.ucTool_EditLabelDefine), onShown)
    End Sub

    <Fact>
    Public Sub LabelTypedIntoTheNewRowGetsTheInsertButtonsDefaults()
        WithDialog(Sub(f)
                       ' 新しい行のテキストだけを入力し、行の挿入 の行と並べて OK
                       f.dgvLabelDefine.CurrentCell = f.dgvLabelDefine.Rows(f.dgvLabelDefine.NewRowIndex).Cells("LabelText")
                       f.dgvLabelDefine.BeginEdit(True)
                       f.dgvLabelDefine.EditingControl.Text = "洗浄"
                       ' EndEdit commits the typed text to the cell before the buttons are
                       ' clicked.
                       f.dgvLabelDefine.EndEdit()
                       TestHost.Click(f.btnInsertRow)
                       TestHost.Click(f.btnOK)
                   End Sub)
        ' Select with no filter returns every row of the table, so the assertions cover all
        ' definitions.
        Dim defs As DataRow() = StartUp.MSP.KTH.LabelDefine.DT_LabelDefine.Select()
        Assert.Contains("洗浄", defs.Select(Function(d) d("LabelText").ToString))
        ' どの行も（開いたときの行も）行の挿入 と同じ 楕円・6・黒字・白地・線幅1・黒線
        Assert.Equal({"楕円|6|#FF000000|#FFFFFFFF|1|#FF000000"},
                     defs.Select(Function(d) String.Join("|", {"LabelType", "FontSize", "ForeColor", "BackColor", "LineWidth", "LineColor"}.Select(Function(c) d(c).ToString))).Distinct())
    End Sub

    <Fact>
    Public Sub PaintingTheColourCellsChangesNoValue()
        ' The count stays at -1 if the dialog callback never runs, so the final check cannot pass
        ' by default.
        Dim changes As Integer = -1
        WithDialog(Sub(f)
                       ' 色の列を出して描き直す（値を書き換えると Mono では描き直しが止まらない）
                       f.dgvLabelDefine.FirstDisplayedScrollingColumnIndex = f.dgvLabelDefine.Columns("ForeColor").Index
                       changes = 0
                       ' The handler is attached after the scroll, so only value changes raised by
                       ' the repaint are counted.
                       AddHandler f.dgvLabelDefine.CellValueChanged, Sub() changes += 1
                       f.dgvLabelDefine.Refresh()
                       TestHost.Click(f.btnCancel)
                   End Sub)
        Assert.Equal(0, changes)
    End Sub
End Class
