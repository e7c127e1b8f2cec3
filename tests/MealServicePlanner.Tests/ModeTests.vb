''' <summary>
''' 現在のモード、タブの切り替え、新規作成時のツールボード
''' </summary>
Public Class ModeTests

    ''' <summary>
    ''' タブを選ぶ（表示されていない TabControl は SelectedIndexChanged を起こさないので、ここで起こす）
    ''' </summary>
    Private Shared Sub SelectTab(tab As TabPage)
        StartUp.FrmMain.tbcMain.SelectedTab = tab
        ' OnSelectedIndexChanged is protected, so reflection calls it on the TabControl to raise
        ' the event that the main form handles.
        GetType(TabControl).GetMethod("OnSelectedIndexChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(StartUp.FrmMain.tbcMain, {EventArgs.Empty})
    End Sub

    Private Shared Function DousenItems() As List(Of ucToolContents_DousenItem)
        ' The flow-line items are the board's child controls, read at the moment of the call.
        Return StartUp.FrmMain.ucTool_SetDousen.pnlChildren.Controls.OfType(Of ucToolContents_DousenItem).ToList
    End Function

    <Fact>
    Public Sub NewFileAfterOpenEmptiesToolBoards()
        TestHost.NewDocumentWithMenus("カレー|人参/玉葱|田中", "サラダ|胡瓜|佐藤")
        ' A new GUID gives every run its own temp file name.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N") & ".mspf")
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.SaveFile(path, False))
        ' IsCheckFile is cleared before each file operation, so neither OpenFile nor NewFile stops
        ' on a save prompt.
        StartUp.MSP.IsCheckFile = False
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.OpenFile(path))
        Assert.Equal(5, DousenItems.Count)

        StartUp.MSP.IsCheckFile = False
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.NewFile())
        ' NewFile must remove the items that were built from the opened file.
        Assert.Empty(DousenItems)
    End Sub

    <Fact>
    Public Sub FlowLineToolTakesEscAndArrowsInDousenzuTab()
        TestHost.NewDocumentWithMenus("カレー|人参/玉葱|田中")
        ' Selecting the Dousenzu tab makes that the current mode, so the flow-line board receives
        ' keys.
        SelectTab(StartUp.FrmMain.tbpDousenzu)
        Dim item As ucToolContents_DousenItem = DousenItems.First
        ' Clicking an item puts the layout into AddDousen mode.
        TestHost.Click(item)
        Dim layout = StartUp.MSP.DSZ.Layout
        Assert.Equal(DousenzuLayout.ControlMode.AddDousen, layout.ActiveControlMode)

        ' An active ID is set here so the Escape press has something to clear.
        layout.ActiveDousenID = "1"
        ' OnPreviewKeyDown is protected; calling it through reflection simulates a key press on a
        ' control that is not on screen.
        Dim pressKey = Sub(k As Keys) GetType(Control).GetMethod("OnPreviewKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(item, {New PreviewKeyDownEventArgs(k)})
        pressKey(Keys.Escape)
        Assert.Equal("", layout.ActiveDousenID)

        Dim before As Point = layout.DisplaySet.Offset
        ' Down scrolls the view, which shows up as a change in DisplaySet.Offset.
        pressKey(Keys.Down)
        Assert.NotEqual(before, layout.DisplaySet.Offset)

        ' ボードが作り直されても、ボードで押したキーは一度だけ働く
        Dim stepY As Integer = layout.DisplaySet.Offset.Y - before.Y
        before = layout.DisplaySet.Offset
        GetType(Control).GetMethod("OnPreviewKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(StartUp.FrmMain.ucTool_SetDousen, {New PreviewKeyDownEventArgs(Keys.Down)})
        Assert.Equal(before.Y + stepY, layout.DisplaySet.Offset.Y)
    End Sub

    <Fact>
    Public Sub ApplyBasicInformationReturnsToCurrentModeTab()
        TestHost.NewDocumentWithMenus("カレー|人参|田中")
        SelectTab(StartUp.FrmMain.tbpKouteihytou)
        SelectTab(StartUp.FrmMain.tbpBasicInformation)
        ' 表示中のように、タブの切り替えで Selecting が起きるようにし、基本情報を編集してから適用する
        Assert.NotEqual(IntPtr.Zero, StartUp.FrmMain.tbcMain.Handle)
        ' Setting IsChanged simulates unsaved edits in the basic information.
        StartUp.FrmMain.UcBasicInformation.IsChanged = True
        Dim shown As List(Of String) = TestHost.CloseDialogsDuring(Sub() TestHost.Click(StartUp.FrmMain.UcBasicInformation.btnApply))
        Assert.Same(StartUp.FrmMain.tbpKouteihytou, StartUp.FrmMain.tbcMain.SelectedTab)
        Assert.Single(shown) ' 適用したという知らせだけで、変更を捨てるかは尋ねない
        Assert.False(StartUp.FrmMain.UcBasicInformation.IsChanged)
    End Sub
End Class
