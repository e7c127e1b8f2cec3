Imports System.Reflection

''' <summary>
''' 基本情報と工程表の操作（ライセンス確認の後ろで、プログラムのクラスを通して）
''' </summary>
Public Class KouteihyouTests
    Implements IDisposable

    ''' <summary>後のテストの新規作成が保存の確認で止まらないようにする</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit creates a new instance for each Fact and disposes it afterwards, so this reset
        ' runs after every test in the class.
        StartUp.MSP.IsCheckFile = False
    End Sub

    ''' <summary>献立２つ（担当３人）の新規文書を作り、工程表の表示を拡大１・ずれ０にする（画面座標＝図面座標）</summary>
    Private Shared Sub NewChart()
        NewFile()
        TestHost.NewDocumentWithMenus("カレー|人参/玉葱|田中,鈴木", "サラダ|胡瓜/トマト|佐藤")
        With StartUp.MSP.KTH.Layout
            ' With Offset (0,0) and Scale 1, the chart coordinates returned by At can be sent
            ' directly as mouse coordinates.
            .DisplaySet.Offset = New Point(0, 0)
            .DisplaySet.Scale = 1
            .DisplaySet.Size = New Size(1600, 1000)
            .DisplaySet.ImageSize = .DisplaySet.Size
            ' StartUp state is shared between tests, so a selection left over from an earlier test
            ' is cleared here.
            .ArySelectionSet = {}
        End With
        ' Rebuilds the rows from the three staff in the two menus (田中, 鈴木, 佐藤); At's row indexes 0
        ' to 2 depend on this.
        StartUp.MSP.KTH.KouteihyouArea.SetArea(StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs)
        WaitPaint()
    End Sub

    ''' <summary>保存の確認を出さずに新規作成する</summary>
    Private Shared Sub NewFile()
        TestHost.Start()
        StartUp.MSP.IsCheckFile = False
        ' Any dialog that still opens during NewFile is closed, so the test does not block on a
        ' modal form.
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.NewFile())
    End Sub

    Private Shared Function AllControls(Of T As Control)(root As Control) As IEnumerable(Of T)
        ' Recurses depth first: each child's descendants come before the child itself, and root is
        ' never included; the result is empty when nothing matches.
        Return root.Controls.Cast(Of Control).SelectMany(Function(c) AllControls(Of T)(c).Concat(If(TypeOf c Is T, {DirectCast(c, T)}, {})))
    End Function

    ''' <summary>担当行 row の、作業開始から minutes 分の時刻の、行の高さ rateY の点</summary>
    Private Shared Function At(row As Integer, minutes As Integer, Optional rateY As Single = 0.5F) As Point
        Dim HI As MSP_HinagataInfo = StartUp.MSP.KTH.HinagataInfo
        ' rateY is a fraction of the row height, for example 0.5 for the middle; CInt rounds the
        ' result to whole pixels.
        Dim p As PointF = StartUp.MSP.KTH.KouteihyouArea.GetCoordinates_FromTimeAndRateY(row, HI.WorkTime_Start.AddMinutes(minutes), rateY, HI)
        Return New Point(CInt(p.X), CInt(p.Y))
    End Function

    ''' <summary>工程表の画面にマウス操作（"MouseDown" など）を送る</summary>
    Private Shared Sub Mouse(name As String, p As Point, Optional button As MouseButtons = MouseButtons.Left, Optional delta As Integer = 0)
        Dim args As New MouseEventArgs(button, 1, p.X, p.Y, delta)
        ' "On" & name must name a protected Control method that takes MouseEventArgs, for example
        ' "MouseWheel" becomes OnMouseWheel; WaitPaint then lets the next event see the repainted
        ' layout.
        GetType(Control).GetMethod("On" & name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(StartUp.ucKTH_DOC, {args})
        WaitPaint()
    End Sub

    ''' <summary>裏で描いている工程表を描き終えるまで待つ</summary>
    Private Shared Sub WaitPaint()
        While StartUp.MSP.KTH.Layout.bgwPaint.IsBusy
            Application.DoEvents()
        End While
    End Sub

    Private Shared Sub Drag(fromP As Point, toP As Point)
        ' Moves first with no button pressed, so the control sees the pointer at the start point
        ' before the press; then it presses, moves with the left button held, and releases.
        Mouse("MouseMove", fromP, MouseButtons.None)
        Mouse("MouseDown", fromP)
        Mouse("MouseMove", toP)
        Mouse("MouseUp", toP)
    End Sub

    ''' <summary>処理の間に開いたモーダルなフォーム T に onShown を一度だけ行う（OK を押すなど）</summary>
    Friend Shared Sub During(Of T As Form)(action As Action, onShown As Action(Of T))
        Dim done As Boolean = False
        ' A WinForms Timer ticks on the UI thread, and while action blocks in ShowDialog the modal
        ' loop keeps handling messages, so a tick can find the open form; done makes sure onShown
        ' runs only once, even if several ticks find the form.
        Using tmr As New System.Windows.Forms.Timer() With {.Interval = 200}
            AddHandler tmr.Tick, Sub()
                                     Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault
                                     If Not done AndAlso f IsNot Nothing AndAlso f.Visible Then
                                         done = True
                                         onShown(f)
                                     End If
                                 End Sub
            tmr.Start()
            ' If action opens a modal form, it returns only after onShown has closed it, for
            ' example by clicking OK.
            action()
        End Using
        ' Fails the test if no visible T appeared while action was running; the Using block has
        ' already stopped and disposed the timer.
        Assert.True(done, GetType(T).Name & " was not shown")
    End Sub

    Private Shared Function Items() As DataRow()
        ' Select with no filter returns every current row in table order.
        Return StartUp.MSP.KTH.KouteihyouItems.DT_KouteiItems.Select()
    End Function

    ''' <summary>工程ツールで空き時間を押して伸ばし、工程を加える</summary>
    Private Shared Function AddTask(row As Integer, fromMin As Integer, toMin As Integer) As DataRow
        TestHost.Click(StartUp.FrmMain.ucToolContents_KouteiItem)
        Drag(At(row, fromMin), At(row, toMin))
        ' Returns the last row on the assumption that the drag appended exactly one new item at
        ' the end of the table.
        Return Items().Last
    End Function

    ''' <summary>新規作成し、基本情報の 1 行目の ".." から、path に保存したサラダを referenceType の方法で適用する</summary>
    Private Shared Function ApplyPastMenu(path As String, referenceType As Integer) As DataGridView
        NewFile()
        StartUp.MSP.SetUcBasicInfomation()
        Dim grid As DataGridView = StartUp.FrmMain.UcBasicInformation.dgvKondateInfo
        grid.CurrentCell = grid.Rows(0).Cells("Kondate")
        ' Acts as a click on row 0's KondateHistoryButton cell; the history form is then taken
        ' from UcBasicInformation.
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New DataGridViewCellEventArgs(grid.Columns("KondateHistoryButton").Index, 0)})
        Dim hist As frmKondateHistory = StartUp.FrmMain.UcBasicInformation.frmKondateHistory
        hist.SetFilter("サラダ")
        ' In these tests, index 0 applies the menu together with its reference file, and index 1
        ' applies only the information, without a reference file.
        hist.cmbReferenceType.SelectedIndex = referenceType
        Dim view As DataView = DirectCast(hist.DGV.DataSource, DataView)
        ' Finds the grid row whose FilePath equals path, which relies on the grid rows matching
        ' the order of the view; First throws if the saved file is not listed.
        hist.DGV.CurrentCell = hist.DGV.Rows(Enumerable.Range(0, view.Count).First(Function(i) view(i)("FilePath").ToString = path)).Cells(1)
        TestHost.Click(hist.btnApplayKondate)
        hist.Close()
        Return grid
    End Function

    <Fact>
    Public Sub BasicInformationInsertApplyAndCancel()
        NewFile()
        StartUp.MSP.SetUcBasicInfomation()
        Dim UC As UcBasicInformation = StartUp.FrmMain.UcBasicInformation
        Dim grid As DataGridView = UC.dgvKondateInfo
        TestHost.Click(UC.btnInsertRow)
        TestHost.Click(UC.btnInsertRow)
        ' The first value, the ID column, is left empty because these rows are new.
        grid.Rows(0).SetValues(Nothing, "カレー", "人参/玉葱/豚肉", "田中,鈴木", True)
        ' The full-width separators "／" and "、" are entered on purpose; the asserts below show
        ' that Apply converts them to "/" and ",".
        grid.Rows(1).SetValues(Nothing, "サラダ", "胡瓜／トマト", "佐藤、伊藤")
        TestHost.CloseDialogsDuring(Sub() TestHost.Click(UC.btnApply))

        Dim rows As DataRow() = StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs.Select()
        Assert.Equal({"カレー", "サラダ"}, rows.Select(Function(r) r("Kondate").ToString))
        Assert.Equal("胡瓜/トマト", rows(1)("Shokuzai").ToString)
        Assert.Equal("佐藤,伊藤", rows(1)("Staffs").ToString)
        Assert.True(CBool(rows(0)("IsAllergyFriendly")))
        ' 5 is the number of distinct ingredients in the two menus: 人参, 玉葱, 豚肉, 胡瓜 and トマト; the
        ' staff count of 4 is 田中, 鈴木, 佐藤 and 伊藤.
        Assert.Equal(5, StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows.Count)
        Assert.Equal(4, StartUp.MSP.KTH.KouteihyouArea.GetKouteihyouStaffCount(StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs))

        ' 行の削除（IDのない行）とキャンセルで、適用済みの内容に戻る
        TestHost.Click(UC.btnInsertRow)
        grid.ClearSelection()
        grid.Rows(2).Selected = True
        TestHost.Click(UC.btnDeleteRow)
        ' Only the unsaved third row is removed, which leaves the two applied rows and the grid's
        ' new-row placeholder.
        Assert.Equal(3, grid.Rows.Count)
        grid.Rows(0).Cells("Kondate").Value = "変更"
        TestHost.CloseDialogsDuring(Sub() TestHost.Click(UC.btnCancel))
        ' Cancel throws away the unapplied "変更" edit and shows the applied menu name again.
        Assert.Equal("カレー", grid.Rows(0).Cells("Kondate").Value)

        ' Delete キーで消す行に ID があれば、現在の行に ID がなくても確かめる（いいえで残る）
        TestHost.Click(UC.btnInsertRow)
        grid.CurrentCell = grid.Rows(2).Cells("Kondate")
        ' Row 0 has an ID from the earlier Apply, while the current cell sits in the new row 2,
        ' which has none; answering No must set Cancel.
        Dim deleting As New DataGridViewRowCancelEventArgs(grid.Rows(0))
        Dim asked As List(Of String) = TestHost.CloseDialogsDuring(Sub() GetType(DataGridView).GetMethod("OnUserDeletingRow", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {deleting}),
                                                                   Sub(f) f.DialogResult = DialogResult.No)
        Assert.Single(asked)
        Assert.True(deleting.Cancel)
    End Sub

    <Fact>
    Public Sub PastMenuWithReferenceFileIsApplied()
        NewChart()
        ' Row 2 is 佐藤, the only staff member for サラダ. After the past サラダ is applied into a new
        ' document, its task must come back as the only item, with the new row 0's KondateID and
        ' StaffRowIndex 0.
        AddTask(2, 60, 120)
        ' A GUID in the file name keeps parallel or repeated runs from sharing a file.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N") & ".mspf")
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.SaveFile(path, False))

        Dim UC As UcBasicInformation = StartUp.FrmMain.UcBasicInformation
        Dim grid As DataGridView = ApplyPastMenu(path, 0)
        Assert.Equal("サラダ", grid.Rows(0).Cells("Kondate").Value)
        Assert.Equal(path, grid.Rows(0).Cells("ReferenceFilePath").Value)

        TestHost.CloseDialogsDuring(Sub() TestHost.Click(UC.btnApply))
        Dim task As DataRow = Items().Single
        Assert.Equal(StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs.Rows(0)("KondateID"), task("KondateID"))
        Assert.Equal(0, CInt(task("StaffRowIndex")))
    End Sub

    <Fact>
    Public Sub ChartDrawsTitleDateRowsAndTimeScaleInBothDateStyles()
        NewChart()
        Dim KA As MSP_KouteihyouArea = StartUp.MSP.KTH.KouteihyouArea
        ' The three staff rows from NewChart give a height of 3 times DefaultRowHeight.
        Assert.Equal(3 * MSP_KouteihyouArea.DefaultRowHeight, KA.Kouteihyou_H)
        Assert.StartsWith("令和", General_Date.ConvJapaneseEra(StartUp.MSP.KTH.HinagataInfo.MealServiceDay))
        Dim L As KouteihyouLayout = StartUp.MSP.KTH.Layout
        Dim japanese As Boolean = StartUp.MSP.CNF.IsJapaneseDate
        ' Toggling twice returns the setting to its starting value, so later tests see the same
        ' date style; the layer image is checked after each toggle.
        For i As Integer = 1 To 2
            StartUp.FrmMain.tsmView_JapaneseDate.PerformClick()
            Assert.Equal(Not japanese, StartUp.MSP.CNF.IsJapaneseDate)
            japanese = StartUp.MSP.CNF.IsJapaneseDate
            WaitPaint()
            L.PaintContent(Nothing, L.LayerSet.HinagataInfo, L.DisplaySet)
            Assert.NotNull(L.LayerSet.HinagataInfo.IMG)
        Next
    End Sub

    <Fact>
    Public Sub ViewZoomsFitsScrollsAndMoves()
        NewChart()
        Dim DS As DisplaySet = StartUp.MSP.KTH.Layout.DisplaySet
        StartUp.FrmMain.tsbKTH_ZoomIn.PerformClick()
        ' The zoom buttons only choose a mode, and the zoom itself is applied by a press on the
        ' chart; two zoom-out presses are used to bring the scale below 1 from where the zoom-in
        ' left it.
        Mouse("MouseDown", New Point(100, 100))
        Assert.True(DS.Scale > 1)
        StartUp.FrmMain.tsbKTH_ZoomOut.PerformClick()
        Mouse("MouseDown", New Point(100, 100))
        Mouse("MouseDown", New Point(100, 100))
        Assert.True(DS.Scale < 1)
        StartUp.FrmMain.tsbDSZ_AutoFit.PerformClick()
        Dim fit As Single = DS.Scale
        Dim y As Integer = DS.Offset.Y
        ' A delta of -120 is one wheel notch toward the user and must lower Offset.Y; the Right
        ' key must lower Offset.X.
        Mouse("MouseWheel", New Point(100, 100), MouseButtons.None, -120)
        Assert.True(DS.Offset.Y < y)
        Dim x As Integer = DS.Offset.X
        StartUp.MSP.KTH.Layout.PreviewKeyDown(StartUp.ucKTH_DOC, New PreviewKeyDownEventArgs(Keys.Right))
        Assert.True(DS.Offset.X < x)
        x = DS.Offset.X
        StartUp.FrmMain.tsbKTH_Move.PerformClick()
        ' With the Move tool, a 40-pixel drag must shift Offset.X by exactly 40 and leave the
        ' fitted scale unchanged.
        Drag(New Point(300, 300), New Point(340, 300))
        Assert.Equal(x + 40, DS.Offset.X)
        Assert.Equal(fit, DS.Scale)
    End Sub

    <Fact>
    Public Sub TaskIsAddedOnEmptyCellAndStretched()
        NewChart()
        Dim task As DataRow = AddTask(1, 30, 90)
        ' Only the start time must match the press point exactly; the end time is only required to
        ' reach at least 90 minutes.
        Assert.Equal(StartUp.MSP.KTH.HinagataInfo.WorkTime_Start.AddMinutes(30), task("StartTime"))
        Assert.True(CDate(task("EndTime")) >= StartUp.MSP.KTH.HinagataInfo.WorkTime_Start.AddMinutes(90))
        Assert.Equal(1, CInt(task("StaffRowIndex")))
        Assert.Equal("工程", task("Caption"))

        ' 加えたばかりの工程の、描かれた右のグリップを引くと、その工程が伸びる
        Dim r As RectangleF = StartUp.MSP.KTH.KouteihyouArea.GetRectangle(1, 1, CDate(task("StartTime")), CDate(task("EndTime")), StartUp.MSP.KTH.HinagataInfo)
        ' The drag starts at the midpoint of the task rectangle's right edge; afterwards there
        ' must still be one item, so the drag stretched the task rather than adding a new one.
        Drag(New Point(CInt(r.Right), CInt(r.Y + r.Height / 2)), At(1, 150))
        Assert.Single(Items())
        Assert.True(CDate(task("EndTime")) >= StartUp.MSP.KTH.HinagataInfo.WorkTime_Start.AddMinutes(150))

        ' 別の工程を加えたあと、工程ツールで前の工程に重ねると、その工程の時刻が出る
        AddTask(0, 180, 210)
        TestHost.Click(StartUp.FrmMain.ucToolContents_KouteiItem)
        ' With the task tool, hovering at 60 minutes over the earlier task shows its start and end
        ' in short time format, joined by " - ".
        Mouse("MouseMove", At(1, 60), MouseButtons.None)
        Assert.Equal(CDate(task("StartTime")).ToShortTimeString() & " - " & CDate(task("EndTime")).ToShortTimeString(), StartUp.FrmMain.tsStatus_MainLabel.Text)
    End Sub

    <Fact>
    Public Sub SelectedTaskIsResizedByItsEightGrips()
        NewChart()
        Dim task As DataRow = AddTask(0, 60, 120)
        Dim L As KouteihyouLayout = StartUp.MSP.KTH.Layout
        StartUp.FrmMain.tsbKTH_Pointer.PerformClick()
        ' A click with the Pointer tool on the task selects it, giving a single KouteiItem
        ' selection whose rectangle is used for the grips.
        Mouse("MouseDown", At(0, 75))
        Mouse("MouseUp", At(0, 75))
        Assert.Equal(MSP_KouteihyouArea.SelectionType.KouteiItem, L.ArySelectionSet.Single.Type)
        Dim r As RectangleF = L.ArySelectionSet(0).Rect
        Assert.Equal(8, L.GetGripPoints_KouteiItem(r.X, r.Y, r.Width, r.Height, 0, L.DisplaySet).Length)

        ' 下中央のグリップを次の担当行まで、右中央のグリップを 30 分右まで引く
        Drag(New Point(CInt(r.X + r.Width / 2), CInt(r.Bottom)), At(1, 75))
        Assert.Equal(2, CInt(task("ConcatRowCount")))
        ' The rectangle is read again because the first resize changed it, and the next grip
        ' position depends on the new size.
        r = L.ArySelectionSet(0).Rect
        Drag(New Point(CInt(r.Right), CInt(r.Y + r.Height / 2)), At(0, 150))
        ' The expected end is 165 minutes after the start of work, 15 minutes past the 150-minute
        ' point where the button was released.
        Assert.Equal(StartUp.MSP.KTH.HinagataInfo.WorkTime_Start.AddMinutes(165), task("EndTime"))
    End Sub

    <Fact>
    Public Sub DoubleClickedTaskIsEdited()
        NewChart()
        Dim task As DataRow = AddTask(0, 60, 120)
        StartUp.FrmMain.tsbKTH_Pointer.PerformClick()
        Mouse("MouseDown", At(0, 75))
        During(Of frmSetKouteiItem)(Sub() Mouse("MouseDoubleClick", At(0, 75)),
                                    Sub(f)
                                        f.txtKouteiCaption.Text = "炊飯"
                                        ' Sets the end to the start plus two hours with the same
                                        ' minute, so if the task starts at 9:00, the new end is
                                        ' 11:00.
                                        f.txtEndHour.Text = CStr(CDate(task("StartTime")).AddHours(2).Hour)
                                        f.txtEndMinute.Text = CStr(CDate(task("StartTime")).Minute)
                                        TestHost.Click(f.btnOK)
                                    End Sub)
        Assert.Equal("炊飯", task("Caption"))
        Assert.Equal(CDate(task("StartTime")).AddHours(2), task("EndTime"))

        ' 時刻にない 25 時で OK を押すと、知らせて閉じない
        Using f As New frmSetKouteiItem
            f.txtKouteiCaption.Text = "炊飯"
            f.txtStartHour.Text = CStr(CDate(task("StartTime")).Hour)
            f.txtEndHour.Text = "25"
            f.DialogResult = DialogResult.OK
            Dim closing As New FormClosingEventArgs(CloseReason.UserClosing, False)
            Dim shown As List(Of String) = TestHost.CloseDialogsDuring(Sub() GetType(Form).GetMethod("OnFormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {closing}))
            Assert.True(closing.Cancel)
            Assert.Single(shown)
        End Using
    End Sub

    <Fact>
    Public Sub LabelsAreDefinedPlacedMovedResizedAndDeleted()
        NewChart()
        ' 挿入した２行（IDは空）を OK で定義にする
        During(Of frmSetLabelDefine)(Sub() TestHost.Click(StartUp.FrmMain.ucTool_EditLabelDefine),
                                     Sub(f)
                                         TestHost.Click(f.btnInsertRow)
                                         ' Two rows are inserted but only the first is filled in.
                                         TestHost.Click(f.btnInsertRow)
                                         f.dgvLabelDefine.Rows(0).Cells("LabelType").Value = "四角形"
                                         f.dgvLabelDefine.Rows(0).Cells("LabelText").Value = "洗浄"
                                         TestHost.Click(f.btnOK)
                                     End Sub)
        Dim defs As DataRow() = StartUp.MSP.KTH.LabelDefine.DT_LabelDefine.Select("LabelType <> ''")
        Assert.Equal(3, defs.Length) ' Mono が開くときに加える空の行も既定値を持つ
        ' Rows that were inserted with an empty ID must have an ID once OK is pressed.
        Assert.DoesNotContain("", defs.Select(Function(d) d("ID").ToString))
        Dim id As String = defs.Single(Function(d) d("LabelText").ToString = "洗浄")("ID").ToString
        ' Picks the tool button bound to the new 洗浄 definition, so the next drag places that
        ' label.
        TestHost.Click(AllControls(Of ucToolContents_LabelItem)(StartUp.FrmMain.UcTool_CreateLabel).Single(Function(c) c.LabelDefineID = id))

        ' 置いて広げる、動かす、右下のグリップで広げる、Delete で消す
        Drag(At(0, 60, 0.2F), At(0, 90, 0.8F))
        Dim label As DataRow = StartUp.MSP.KTH.KouteihyouLabels.DT_KouteiLabels.Select().Single
        Dim w As Single = CSng(label("LabelWidth"))
        Assert.True(w > StartUp.MSP.KTH.Layout.LabelMinSize.Width)
        StartUp.FrmMain.tsbKTH_Pointer.PerformClick()
        ' With the Pointer tool, a drag from inside the label to the same time in row 1 moves it
        ' to StaffRowIndex 1.
        Drag(At(0, 70, 0.5F), At(1, 70, 0.5F))
        Assert.Equal(1, CInt(label("StaffRowIndex")))
        Dim r As RectangleF = StartUp.MSP.KTH.Layout.ArySelectionSet.Single.Rect
        Drag(New Point(CInt(r.Right), CInt(r.Bottom)), New Point(CInt(r.Right) + 30, CInt(r.Bottom)))
        ' Because the scale is 1, a 30-pixel drag on the bottom-right grip should widen the label
        ' by exactly 30.
        Assert.Equal(w + 30, CSng(label("LabelWidth")), 0)
        ' Delete is sent through the layout's PreviewKeyDown and removes the selected label.
        StartUp.MSP.KTH.Layout.PreviewKeyDown(StartUp.ucKTH_DOC, New PreviewKeyDownEventArgs(Keys.Delete))
        Assert.Empty(StartUp.MSP.KTH.KouteihyouLabels.DT_KouteiLabels.Select())
    End Sub

    <Fact>
    Public Sub AreaToolColoursTheClickedTask()
        NewChart()
        During(Of frmSetKuikiDefine)(Sub() TestHost.Click(StartUp.FrmMain.UcTool_EditKuikiDefine),
                                     Sub(f)
                                         ' 新しい行に名前だけを入力する（背景色と凡例は既定値）
                                         f.dgvKuikiDefine.CurrentCell = f.dgvKuikiDefine.Rows(f.dgvKuikiDefine.NewRowIndex).Cells("Caption")
                                         f.dgvKuikiDefine.BeginEdit(True)
                                         f.dgvKuikiDefine.EditingControl.Text = "汚染"
                                         ' Typing through the editing control and calling EndEdit
                                         ' commits the value to the new row, as a user would.
                                         f.dgvKuikiDefine.EndEdit()
                                         TestHost.Click(f.btnOK)
                                     End Sub)
        Dim def As DataRow = StartUp.MSP.KTH.KuikiDefine.DT_KuikiDefine.Select("[Caption] = '汚染'").Single
        ' Because only the caption was typed, these values are the defaults for a new definition.
        Assert.Equal("#FF000000", def("BackColor"))
        Assert.True(CBool(def("IsLegendItem")))
        Dim task As DataRow = AddTask(0, 60, 120)
        TestHost.Click(AllControls(Of ucToolContents_KuikiItem)(StartUp.FrmMain.UcTool_CreateKuiki).Single(Function(c) c.KuikiDefineID = def("ID").ToString))
        ' A press and release at 90 minutes with the area tool, without moving, must set the
        ' task's Kuiki to the definition's ID.
        Mouse("MouseDown", At(0, 90))
        Mouse("MouseUp", At(0, 90))
        Assert.Equal(def("ID"), task("Kuiki"))
    End Sub

    <Fact>
    Public Sub PointBoxTextIsEditedByDoubleClick()
        NewChart()
        Dim KA As MSP_KouteihyouArea = StartUp.MSP.KTH.KouteihyouArea
        ' Uses a point 100 by 50 pixels inside the point box from its origin, which relies on the
        ' box being at least that large.
        Dim p As New Point(CInt(KA.PointBox_X + 100), CInt(KA.PointBox_Y + 50))
        StartUp.FrmMain.tsbKTH_Pointer.PerformClick()
        Mouse("MouseDown", p)
        During(Of frmPointBox)(Sub() Mouse("MouseDoubleClick", p),
                               Sub(f)
                                   f.TextBox1.Text = "手洗いを徹底する"
                                   TestHost.Click(f.btnOK)
                               End Sub)
        Assert.Equal("手洗いを徹底する", KA.PointBoxText)
    End Sub

    <Fact>
    Public Sub PastMenuInfoOnlyGetsItsOwnFlowLineMenu()
        NewChart()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N") & ".mspf")
        ' The saved file contains the two menus from NewChart and no tasks.
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.SaveFile(path, False))

        Dim UC As UcBasicInformation = StartUp.FrmMain.UcBasicInformation
        ApplyPastMenu(path, 1)

        ' 情報のみの適用は参照ファイルを持たず、献立と食材が動線の定義に入る
        TestHost.CloseDialogsDuring(Sub() TestHost.Click(UC.btnApply))
        Dim kondate As String = StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs.Rows(0)("Kondate").ToString
        ' The applied menu name must be listed in the line definitions for menus.
        Assert.Contains(kondate, StartUp.MSP.DSZ.DousenDefine_Kondate.DT_DsnKondate.Select().Select(Function(r) r("Kondate").ToString))
        Assert.NotEmpty(StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Select())
    End Sub
End Class
