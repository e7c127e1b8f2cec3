Imports System.IO

''' <summary>
''' 動線図の仕事：図面を開き、基準尺度、動線定義、動線、図形、選択と編集、凡例、表示（ライセンス確認の後ろで）
''' </summary>
Public Class DousenzuTests
    Implements IDisposable

    ''' <summary>裏の再描画が終わってから次のテストへ</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit builds a fresh instance for each test and disposes it afterwards, so this runs
        ' after every test.
        Settle()
    End Sub

    ''' <summary>裏で描いている再描画（bgwPaint）が終わるまで待つ。同じレイヤーに描くので、その後で描く</summary>
    Private Sub Settle()
        ' BackgroundWorker reports completion through the UI thread, so messages have to be pumped
        ' here. Sleeping without DoEvents could leave IsBusy true.
        Do While StartUp.MSP.DSZ.Layout.bgwPaint.IsBusy
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' This last pump handles messages that were queued by the worker's completion.
        Application.DoEvents()
    End Sub

    Private Sub PaintLayer(layer As LayerItemBase)
        Settle()
        ' The layer is painted on this thread only after the background painter has finished, so
        ' the two never draw onto the same layer at once.
        L.PaintContent(Nothing, layer, L.DisplaySet)
    End Sub

    Private ReadOnly Property L As DousenzuLayout
        Get
            Return StartUp.MSP.DSZ.Layout
        End Get
    End Property

    ''' <summary>献立 2 つを適用し、800x600 の図面を開いて、表示を等倍・原点にする</summary>
    Private Sub NewDocumentWithFloor()
        ' The two menus give three ingredient definitions, 人参, 玉葱 and 胡瓜, which the tests select
        ' by name in ChooseLine.
        TestHost.NewDocumentWithMenus("カレー|人参/玉葱|田中,鈴木", "サラダ|胡瓜|佐藤")
        Dim png As String = Path.Combine(Path.GetTempPath(), "msp_floor_" & Guid.NewGuid.ToString("N") & ".png")
        ' The floor image is white at 800x600 with a black bar covering x 10–29 and y 10–589, and
        ' FloorImageIsOpened samples a pixel inside that bar.
        Using bmp As New Bitmap(800, 600)
            Using gr As Graphics = Graphics.FromImage(bmp)
                gr.Clear(Color.White)
                gr.FillRectangle(Brushes.Black, 10, 10, 20, 580)
            End Using
            bmp.Save(png, Imaging.ImageFormat.Png)
        End Using
        StartUp.MSP.DSZ.FloorImgSet.FilePath = png
        StartUp.MSP.DSZ.FloorImgSet.LoadImage()
        ' Scale 1 with zero offsets makes screen and image coordinates equal, so the click
        ' positions in these tests are also the stored coordinates.
        L.DisplaySet.Scale = 1
        L.DisplaySet.Offset = New Point(0, 0)
        L.DisplaySet.Size = New Size(1000, 700)
        L.DisplaySet.ImageSize = New Size(1000, 700)
        L.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        L.LastControlMode = DousenzuLayout.ControlMode.Pointer
        L.DisplaySet.ImageOffset = New Point(0, 0)
        L.DisplaySet.ImageScale = 1
        ' The selection is cleared so objects left selected by an earlier test cannot affect the
        ' clicks that follow.
        L.ArySelectionSet = {}
        Settle()
    End Sub

    Private Sub Mouse(kind As String, x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left)
        ' The click count is 2 only for "double", and the wheel delta is always 0.
        Dim e As New MouseEventArgs(button, If(kind = "double", 2, 1), x, y, 0)
        Select Case kind
            Case "down" : L.MouseDown(StartUp.ucDSZ_DOC, e)
            Case "move" : L.MouseMove(StartUp.ucDSZ_DOC, e)
            Case "up" : L.MouseUp(StartUp.ucDSZ_DOC, e)
            Case "double" : L.MouseDoubleClick(StartUp.ucDSZ_DOC, e)
        End Select
        ' Settling after each event makes sure the next event meets a finished redraw.
        Settle()
    End Sub

    Private Sub Click(x As Integer, y As Integer)
        Mouse("down", x, y)
        Mouse("up", x, y)
    End Sub

    Private Sub Drag(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Mouse("down", x1, y1)
        ' The intermediate move uses integer midpoints. For example, a drag from (100,100) to
        ' (300,180) passes through (200,140).
        Mouse("move", (x1 + x2) \ 2, (y1 + y2) \ 2)
        Mouse("move", x2, y2)
        Mouse("up", x2, y2)
    End Sub

    ''' <summary>動線ツールの項目をクリックしたときと同じく、食材の動線を描くモードにする</summary>
    Private Sub ChooseLine(shokuzai As String)
        ' The definition ID is looked up by ingredient name, and indexing with (0) throws if no
        ' definition has that name.
        Dim id As String = StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Select("[Shokuzai] = '" & shokuzai & "'")(0)("Shokuzai_ID").ToString
        ' This calls the same handler a click on a line-tool item uses, with a new item that
        ' carries only the definition ID.
        StartUp.FrmMain.ItemClick_DousenItem(New ucToolContents_DousenItem With {.DousenDefineID = id}, EventArgs.Empty)
    End Sub

    Private Sub ClickItem(item As ToolStripItem)
        ' The protected OnClick is invoked by reflection, so the item's Click handlers run without
        ' the context menu or toolbar being shown.
        GetType(ToolStripItem).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(item, {EventArgs.Empty})
        Settle()
    End Sub

    Private Shared Function Menu(name As String) As ToolStripItem
        Return StartUp.ucDSZ_DOC.ContextMenuStrip1.Items(name)
    End Function

    Private Function Points(dousenID As String) As PointF()
        ' Points are sorted by Index so the arrays compare in the order the line is drawn.
        Return StartUp.MSP.DSZ.Dousen.DT_Point.Select("[DousenID] = '" & dousenID & "'", "[Index] ASC").Select(Function(r) New PointF(CSng(r("X")), CSng(r("Y")))).ToArray
    End Function

    ''' <summary>
    ''' Each click in line mode adds a point to the current line, and Escape ends it, so the two
    ''' clicks after Escape start a second line.
    ''' </summary>
    <Fact>
    Public Sub FlowLineIsDrawnAndEndedByEscape()
        NewDocumentWithFloor()
        ChooseLine("人参")
        Click(100, 100)
        Click(300, 100)
        Click(300, 250)
        L.PreviewKeyDown(StartUp.ucDSZ_DOC, New PreviewKeyDownEventArgs(Keys.Escape))
        Click(500, 400)
        Click(600, 400)

        Dim lines = StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows.Cast(Of DataRow).ToList
        Assert.Equal(2, lines.Count)
        ' Clicks are stored unchanged because screen and image coordinates match in
        ' NewDocumentWithFloor.
        Assert.Equal({New PointF(100, 100), New PointF(300, 100), New PointF(300, 250)}, Points(lines(0)("ID").ToString))
        Assert.Equal(2, Points(lines(1)("ID").ToString).Length)
    End Sub

    <Fact>
    Public Sub PointIsInsertedIntoLineByDoubleClick()
        NewDocumentWithFloor()
        ChooseLine("玉葱")
        Click(100, 300)
        Click(300, 300)
        Click(300, 500)
        L.PreviewKeyDown(StartUp.ucDSZ_DOC, New PreviewKeyDownEventArgs(Keys.Escape))
        Dim id As String = StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows(0)("ID").ToString

        L.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        ' A click 2 pixels below the first segment at y 300 still hits the line and selects it.
        Click(200, 302)
        ' The double-click inserts a point at (200,302) between points 0 and 1. The extra mouse-up
        ' completes the sequence a real double-click would produce.
        Mouse("double", 200, 302)
        Mouse("up", 200, 302)

        Assert.Equal({New PointF(100, 300), New PointF(200, 302), New PointF(300, 300), New PointF(300, 500)}, Points(id))
        ' Every point still belongs to the one line, so the double-click did not start a new line.
        Assert.True(StartUp.MSP.DSZ.Dousen.DT_Point.Rows.Cast(Of DataRow).All(Function(r) r("DousenID").ToString = id))
        ' 始点のYが端数でも丸めずに測る：水平線上の点との距離は0
        Assert.Equal(0F, CheckLine.CheckOnLine(0, 10.5F, 100, 10.5F, 50, 10.5F, 8))

        ' 追加した点を引っぱると、保存して開き直しても、線はその点を通って描かれる（点の順に描く）
        Drag(200, 302, 200, 400)
        ' The inserted point is at index 1, and the drag moved it from (200,302) to (200,400).
        Assert.Equal(New PointF(200, 400), Points(id)(1))
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N") & ".mspf")
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.SaveFile(path, False))
        StartUp.MSP.Initialize()
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.OpenFile(path))
        PaintLayer(L.LayerSet.Dousen)
        ' (150,350) is the midpoint of (100,300) and (200,400), so that pixel is drawn only if the
        ' reopened line passes through the moved point.
        Assert.True(L.LayerSet.Dousen.IMG.GetPixel(150, 350).A > 0)
    End Sub

    <Fact>
    Public Sub FloorImageIsOpened()
        NewDocumentWithFloor()
        Assert.Equal(New Size(800, 600), StartUp.MSP.DSZ.FloorImgSet.ImageSize)
        ' With image offset 0 and image scale 1, the image rectangle is exactly the bitmap at the
        ' origin.
        Assert.Equal(New Rectangle(0, 0, 800, 600), StartUp.MSP.DSZ.getImageRect())
        PaintLayer(L.LayerSet.Zumen)
        ' (15,300) lies inside the black bar of the generated floor image.
        Assert.Equal(Color.Black.ToArgb, L.LayerSet.Zumen.IMG.GetPixel(15, 300).ToArgb)
    End Sub

    <Fact>
    Public Sub ScaleIsSetByTwoClicksThenTheLength()
        NewDocumentWithFloor()
        L.ActiveControlMode = DousenzuLayout.ControlMode.SetScaleX
        ' 一回目のクリックでは長さを尋ねない
        Assert.Empty(TestHost.CloseDialogsDuring(Sub() Click(100, 500), Sub(f) f.Close()))
        ' The second click ends a 400-pixel span from x 100 to x 500, and the length dialog is
        ' answered with 8000.
        Dim asked = TestHost.CloseDialogsDuring(Sub() Click(500, 500),
                              Sub(f)
                                  f.Controls.OfType(Of TextBox).First.Text = "8000"
                                  f.AcceptButton.PerformClick()
                              End Sub)
        Assert.Single(asked)
        Assert.Equal(8000, StartUp.MSP.DSZ.BaseScale.BaseHorDistance)
        ' The resolution derived from 8000 over that span is compared to 4 decimal places.
        Assert.Equal(0.02F, L.GetResolution().HOR, 4)
    End Sub

    <Fact>
    Public Sub LineStylesAreEdited()
        NewDocumentWithFloor()
        ' SetDousenDefine is not public, so it is invoked by reflection, and the definition dialog
        ' it opens is edited and confirmed in the callback.
        Dim seen = TestHost.CloseDialogsDuring(Sub() GetType(FrmMain).GetMethod("SetDousenDefine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(StartUp.FrmMain, Nothing),
                             Sub(f)
                                 Dim frm = CType(f, frmSetDousenDefine)
                                 frm.dgvShokuzaiDefine.Rows(0).Cells("Shokuzai_LineStyle").Value = "破線"
                                 frm.dgvShokuzaiDefine.Rows(0).Cells("Shokuzai_LineWidth").Value = "4"
                                 ' Hiding the second menu row leaves one visible menu definition
                                 ' for the tool board count below.
                                 frm.dgvKondateDefine.Rows(1).Cells("Kondate_IsVisible").Value = False
                                 TestHost.Click(frm.btnOK)
                             End Sub)
        Assert.Equal({"frmSetDousenDefine"}, seen)
        Dim rows = StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows.Cast(Of DataRow).ToList
        ' The ingredient rows keep the order in which the menus introduced them.
        Assert.Equal({"人参", "玉葱", "胡瓜"}, rows.Select(Function(r) r("Shokuzai").ToString))
        Assert.Equal("破線", rows(0)("Shokuzai_LineStyle").ToString)
        Assert.Equal(4, CInt(rows(0)("Shokuzai_LineWidth")))
        ' 動線作成ボードには、見える定義（献立 1 つと食材 3 つ）の項目が並ぶ
        Assert.Equal(4, StartUp.FrmMain.ucTool_SetDousen.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control)).OfType(Of ucToolContents_DousenItem).Count)
    End Sub

    <Fact>
    Public Sub ShapesAreDrawnAndEditedByDoubleClick()
        NewDocumentWithFloor()
        L.ActiveControlMode = DousenzuLayout.ControlMode.ShapeRectangle
        ' The drag corners become X, Y, Width and Height, so (100,100) to (300,180) is stored as
        ' 100,100,200,80.
        Drag(100, 100, 300, 180)
        L.ActiveControlMode = DousenzuLayout.ControlMode.ShapeEllipse
        Drag(400, 300, 500, 360)
        Dim shapes = StartUp.MSP.DSZ.Shape.DT_Shape.Rows.Cast(Of DataRow).ToList
        Assert.Equal({CInt(MSP_Shape.ShapeType.Rectangle), CInt(MSP_Shape.ShapeType.Ellipse)}, shapes.Select(Function(r) CInt(r("Shape_Type"))))
        Assert.Equal(New RectangleF(100, 100, 200, 80), New RectangleF(CSng(shapes(0)("Shape_X")), CSng(shapes(0)("Shape_Y")), CSng(shapes(0)("Shape_Width")), CSng(shapes(0)("Shape_Height"))))

        L.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        ' A double-click at the rectangle's centre in pointer mode opens frmSetShape for that
        ' shape.
        Dim seen = TestHost.CloseDialogsDuring(Sub() Mouse("double", 200, 140),
                             Sub(f)
                                 Dim dlg = CType(f, frmSetShape)
                                 dlg.txtShapeCaption.Text = "流し"
                                 dlg.cmbBorderLinewidth.Text = "5"
                                 TestHost.Click(dlg.btnOK)
                             End Sub)
        Assert.Equal({"frmSetShape"}, seen)
        ' shapes(0) is the same DataRow, so the dialog's changes show through it without reading
        ' the table again.
        Assert.Equal(5, CInt(shapes(0)("Shape_BorderWidth")))
        Assert.Equal("流し", StartUp.MSP.DSZ.Text.GetDR(shapes(0)("Shape_TextID"))("Text_String").ToString)

        ' ダイアログでの変更も元に戻す・やり直すの一歩になる
        StartUp.MSP.HST.UnDo()
        ' After the undo the border width is only required to differ from 5; its earlier value is
        ' not fixed by this test.
        Assert.NotEqual(5, CInt(StartUp.MSP.DSZ.Shape.DT_Shape.Rows(0)("Shape_BorderWidth")))
        StartUp.MSP.HST.ReDo()
        Assert.Equal(5, CInt(StartUp.MSP.DSZ.Shape.DT_Shape.Rows(0)("Shape_BorderWidth")))
    End Sub

    <Fact>
    Public Sub SelectionIsMovedResizedOrderedAndDeleted()
        NewDocumentWithFloor()
        L.ActiveControlMode = DousenzuLayout.ControlMode.ShapeRectangle
        Drag(100, 250, 200, 310)
        Drag(300, 250, 400, 310)
        ChooseLine("胡瓜")
        ' This makes a two-point line from (100,500) to (300,500) with no Escape, and the mode is
        ' switched to pointer straight afterwards.
        Click(100, 500)
        Click(300, 500)
        L.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        L.LastControlMode = DousenzuLayout.ControlMode.Pointer
        Dim first As DataRow = StartUp.MSP.DSZ.Shape.DT_Shape.Rows(0)

        ' 図形：選択して移動、右下のグリップで大きさ変更、最前面へ
        Drag(150, 280, 170, 300)
        ' The drag starts inside the first rectangle (x 100–200, y 250–310) and moves it by
        ' (20,20).
        Assert.Equal(New PointF(120, 270), New PointF(CSng(first("Shape_X")), CSng(first("Shape_Y"))))
        ' Hovering over the moved rectangle's bottom-right corner, (120+100, 270+60) = (220,330),
        ' switches the mode to that grip.
        Mouse("move", 220, 330, MouseButtons.None)
        Assert.Equal(DousenzuLayout.ControlMode.SelectionGripBottomRight, L.ActiveControlMode)
        ' Dragging the grip by (40,20) enlarges 100x60 to 140x80.
        Drag(220, 330, 260, 350)
        Assert.Equal(New SizeF(140, 80), New SizeF(CSng(first("Shape_Width")), CSng(first("Shape_Height"))))
        ' The pointer leaves the grip before the menu command runs.
        Mouse("move", 600, 600, MouseButtons.None)
        ClickItem(Menu("tsmnuBringToFlont"))
        Assert.Equal(StartUp.MSP.DSZ.Shape.DT_Shape.Rows.Cast(Of DataRow).Max(Function(r) CInt(r("Shape_ZOrder"))), CInt(first("Shape_ZOrder")))

        ' 動線：選択して移動、最背面へ、削除
        Dim line As DataRow = StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows(0)
        ' The drag grabs the line at its midpoint and moves both points down by 50.
        Drag(200, 500, 200, 550)
        Assert.Equal({New PointF(100, 550), New PointF(300, 550)}, Points(line("ID").ToString))
        ClickItem(Menu("tsmnuSendToBack"))
        Assert.Equal(0, CInt(line("ZOrder")))
        ClickItem(Menu("tsmnuDelete"))
        ' Deleting a line also deletes its rows in DT_Point.
        Assert.Equal(0, StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows.Count)
        Assert.Equal(0, StartUp.MSP.DSZ.Dousen.DT_Point.Rows.Count)
        ' グリップの上にポインターを置いたまま削除しても、次のクリックで残りの図形を選べる
        Click(350, 280)
        ' (400,310) is the bottom-right grip of the second rectangle, which the click at (350,280)
        ' selected.
        Mouse("move", 400, 310, MouseButtons.None)
        ClickItem(Menu("tsmnuDelete"))
        Assert.Equal(1, StartUp.MSP.DSZ.Shape.DT_Shape.Rows.Count)
        ' (190,310) lies inside the first shape, now at x 120–260 and y 270–350.
        Click(190, 310)
        Assert.Same(first, L.ArySelectionSet.Single.DR)
    End Sub

    <Fact>
    Public Sub LineBroughtToFrontIsDrawnOnTop()
        NewDocumentWithFloor()
        Dim defs As DataTable = StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai
        ' Each line gets an opaque colour given as an ARGB hex string, so the crossing pixel shows
        ' which line was drawn last.
        defs.Select("[Shokuzai] = '人参'")(0)("Shokuzai_LineColor") = "#FFFF0000"
        defs.Select("[Shokuzai] = '玉葱'")(0)("Shokuzai_LineColor") = "#FF0000FF"
        ChooseLine("人参")
        ' The horizontal 人参 line at y 450 and the vertical 玉葱 line at x 250 cross at (250,450).
        Click(100, 450)
        Click(400, 450)
        L.PreviewKeyDown(StartUp.ucDSZ_DOC, New PreviewKeyDownEventArgs(Keys.Escape))
        ChooseLine("玉葱")
        Click(250, 350)
        Click(250, 550)
        L.PreviewKeyDown(StartUp.ucDSZ_DOC, New PreviewKeyDownEventArgs(Keys.Escape))

        ' 下の線（人参）を選んで最前面へ：交わる点は人参の色で描かれる
        L.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        L.LastControlMode = DousenzuLayout.ControlMode.Pointer
        ' The click lands on the 人参 line away from the crossing, so only that line is selected.
        Click(150, 450)
        ClickItem(Menu("tsmnuBringToFlont"))
        PaintLayer(L.LayerSet.Dousen)
        Assert.Equal(Color.Red.ToArgb, L.LayerSet.Dousen.IMG.GetPixel(250, 450).ToArgb)
    End Sub

    <Fact>
    Public Sub LineIsCopiedFromContextMenu()
        NewDocumentWithFloor()
        ChooseLine("人参")
        Click(100, 400)
        Click(300, 400)
        L.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        Click(200, 400)
        ClickItem(Menu("tsmnuCopy"))

        Dim lines = StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows.Cast(Of DataRow).ToList
        Assert.Equal(2, lines.Count)
        Assert.Equal(lines(0)("DefineID"), lines(1)("DefineID"))
        ' The copy is offset by (20,20) from the original points (100,400) and (300,400).
        Assert.Equal({New PointF(120, 420), New PointF(320, 420)}, Points(lines(1)("ID").ToString))
        ' The new copy becomes the only selected object.
        Assert.Same(lines(1), L.ArySelectionSet.Single.DR)
    End Sub

    <Fact>
    Public Sub ShapeIsRotatedByRotationGrip()
        NewDocumentWithFloor()
        ' With scale 2 and offset -300, screen = image × 2 − 300 and image = (screen + 300) / 2.
        L.DisplaySet.Scale = 2
        L.DisplaySet.Offset = New Point(-300, -300)
        L.ActiveControlMode = DousenzuLayout.ControlMode.ShapeRectangle
        ' 画像座標 (300,250)-(500,290)、画面では (300,200)-(700,280)
        Drag(300, 200, 700, 280)
        L.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        L.LastControlMode = DousenzuLayout.ControlMode.Pointer
        ' The click at the screen centre (500,240) is the image point (400,270) and selects the
        ' rectangle.
        Click(500, 240)
        ' 回転グリップは上辺中央から画面上 48 ピクセル上に描かれ、そこでつかめる
        L.DisplaySet.ImageScale = 2
        L.DisplaySet.ImageOffset = New Point(-300, -300)
        PaintLayer(L.LayerSet.SelectionSet)
        Assert.Equal(Color.DodgerBlue.ToArgb, L.LayerSet.SelectionSet.IMG.GetPixel(500, 200 - 48).ToArgb)
        Mouse("move", 500, 200 - 48, MouseButtons.None)
        Assert.Equal(DousenzuLayout.ControlMode.SelectionGripRotation, L.ActiveControlMode)
        ' Dragging from the grip above the centre to a point straight right of it turns the shape
        ' by about 90 degrees.
        Drag(500, 200 - 48, 700, 240)
        Dim shape As DataRow = StartUp.MSP.DSZ.Shape.DT_Shape.Rows(0)
        Assert.Equal(90, CSng(shape("Shape_Rotation")), 1)

        ' 回転した図形は縦長に描かれる：中心 (400,270) の 100 下は枠線
        PaintLayer(L.LayerSet.Shape)
        ' After a 90-degree turn the 200x40 rectangle stands 200 tall, so image y 370 is its
        ' bottom edge. In screen terms that is x 400×2−300 = 500 and y 370×2−300 = 440.
        Dim px As Color = L.LayerSet.Shape.IMG.GetPixel(500, (270 + 100) * 2 - 300)
        Assert.True(px.A > 0 AndAlso px.R < 128)

        ' 動線を選んで回転グリップを引いても、動線は回らず例外も出ない
        ChooseLine("玉葱")
        ' The line's screen bounds are x 100–300 and y 400–500. The click at (200,450) hits its
        ' midpoint, and the grip sits 48 pixels above the top centre (200,400).
        Click(100, 400)
        Click(300, 500)
        L.PreviewKeyDown(StartUp.ucDSZ_DOC, New PreviewKeyDownEventArgs(Keys.Escape))
        L.ActiveControlMode = DousenzuLayout.ControlMode.Pointer
        L.LastControlMode = DousenzuLayout.ControlMode.Pointer
        Click(200, 450)
        Mouse("move", 200, 400 - 48, MouseButtons.None)
        Assert.Equal(DousenzuLayout.ControlMode.SelectionGripRotation, L.ActiveControlMode)
        Drag(200, 400 - 48, 300, 400)
    End Sub

    <Fact>
    Public Sub LegendIsDrawnAndDragged()
        NewDocumentWithFloor()
        PaintLayer(L.LayerSet.Legend)
        ' Of the legend rows, the one for flow lines is checked.
        Dim legend As DataRow = StartUp.MSP.DSZ.Legend.DT_Legend.Select("[Legend_Type] = " & CInt(MSP_Legend.LegendType.DSZ_Dousen))(0)
        Assert.True(CSng(legend("Legend_Height")) > 0)
        ' A pixel near the top-left corner is drawn, so the legend is painted close to the origin.
        Assert.True(L.LayerSet.Legend.IMG.GetPixel(12, 12).A > 0)

        Drag(20, 20, 120, 220)
        ' The drag moves the legend by (100,200), so it stood at (8,8) beforehand.
        Assert.Equal(New PointF(108, 208), New PointF(CSng(legend("Legend_X")), CSng(legend("Legend_Y"))))
    End Sub

    <Fact>
    Public Sub ViewIsZoomedPannedWheeledAndFitted()
        NewDocumentWithFloor()
        L.ActiveControlMode = DousenzuLayout.ControlMode.ZoomIn
        ' A click in ZoomIn mode must raise the scale above 1.
        Click(400, 300)
        Assert.True(L.DisplaySet.Scale > 1)
        L.ActiveControlMode = DousenzuLayout.ControlMode.Move
        Dim before As Point = L.DisplaySet.Offset
        Drag(400, 300, 450, 340)
        ' In Move mode the offset follows the drag delta exactly, (50,40) here.
        Assert.Equal(New Point(before.X + 50, before.Y + 40), L.DisplaySet.Offset)
        before = L.DisplaySet.Offset
        ' A negative wheel delta scrolls the view, so the vertical offset gets smaller.
        L.MouseWheel(StartUp.ucDSZ_DOC, New MouseEventArgs(MouseButtons.None, 0, 400, 300, -120))
        Assert.True(L.DisplaySet.Offset.Y < before.Y)

        ClickItem(StartUp.FrmMain.tsbAutoFit_DSZ)
        ' Auto fit is expected to take the smaller of the panel-to-image ratios for the 800x600
        ' floor, so the whole image fits. The scale is compared to 2 decimal places.
        Dim fit As Single = Math.Min(StartUp.FrmMain.pnlDSZ_Document.DisplayRectangle.Width / 800, StartUp.FrmMain.pnlDSZ_Document.DisplayRectangle.Height / 600)
        Assert.Equal(fit, L.DisplaySet.Scale, 2)
    End Sub

End Class
