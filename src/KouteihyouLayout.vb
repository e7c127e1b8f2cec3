' Runs the editing surface of the Kouteihyou document. It holds the view state in DisplaySet, the
' tool mode in ActiveControlMode and LastControlMode, and the current selection in ActSelectionSet
' and ArySelectionSet, and it turns mouse and key events into edits on the rows kept by MSP.KTH. A
' full render runs on bgwPaint: RefreshKouteihyou snapshots offset, scale and size, the worker
' repaints the layers from LayerSet.GetArrayContentItems, and the completion handler either
' restarts a cancelled run or calls MargeLayers to compose the layers and the legend into IMG.
' Small edits skip the worker: they repaint only the touched layers on the UI thread through
' PaintContent and then call MargeLayers, and LayerLock stops those repaints from overlapping the
' worker. Grip dragging depends on the grip points having been set for the current selection, and
' history is recorded on MouseUp when a gesture set IsAddHistory.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports MealServicePlanner.MSP_KouteihyouArea
Public Class KouteihyouLayout

#Region "変数、定数の宣言"
    ''' <summary>
    ''' Screen-sized image built by MargeLayers from the layer images. Each merge disposes and
    ''' replaces it, so a holder of an earlier reference must not keep using it.
    ''' </summary>
    Public IMG As Bitmap                                            '画面表示用イメージバッファ
    ''' <summary>
    ''' Rectangle in absolute coordinates covered by the last rendered layer images. MargeLayers
    ''' derives it from the ImageOffset, ImageScale and ImageSize snapshot, not from the live Offset
    ''' and Scale.
    ''' </summary>
    Public ImgCoordinatesRect As RectangleF
    Public LayerSet As LayerSetItem_Kouteihyou
    Public FloorImgSet As clsImageSet                               '表示に使用するImageBufferSetの配列
    ''' <summary>
    ''' Live view state (offset, scale, size and mouse tracking). RefreshKouteihyou copies Offset,
    ''' Scale and Size into the Image* members before each background render, so the two sets of
    ''' values can differ while the user is zooming or panning.
    ''' </summary>
    Public DisplaySet As New DisplaySet()
    Public KTH_DOC As ucKouteihyou_Document
    ''' <summary>
    ''' Tool in effect right now. Hovering over a selection grip overwrites it with a SelectionGrip*
    ''' value, and moving off the grip puts it back from LastControlMode, so LastControlMode must
    ''' hold the tool the user picked.
    ''' </summary>
    Public ActiveControlMode As ControlMode
    Public LastControlMode As ControlMode

#Region "カーソル定数"
    Public Const Resource_Cursor = "Resource\Cursor"
    Public Const curName_TargetPoint As String = "TargetPoint.cur"
    Public Const curName_TargetPointHor As String = "TargetPointHor.cur"
    Public Const curName_TargetPointVer As String = "TargetPointVer.cur"
    Public Const curName_TextLabel As String = "TextLabel.cur"
    Public Const curName_ZoomIn As String = "ZoomIn.cur"
    Public Const curName_ZoomOut As String = "ZoomOut.cur"
    Public Const curName_Rotation As String = "Rotation.cur"
    Public Const curName_AddDousen As String = "AddDousen.cur"
    Public Const curName_DelDousen As String = "DelDousen.cur"
#End Region

    ''' <summary>
    ''' Resource file names loaded by LoadCursors. Each name that loads is also the key of its
    ''' cursor in colCursor, and SetCursor reads cursors back by these same constants.
    ''' </summary>
    Public AryCurName() As String = New String() {curName_TargetPoint, curName_TargetPointHor, curName_TargetPointVer,
                                        curName_TextLabel, curName_ZoomIn, curName_ZoomOut, curName_Rotation,
                                        curName_AddDousen, curName_DelDousen}
    ''' <summary>
    ''' Cursors keyed by file name. A cursor whose resource stream was missing is never added, and a
    ''' later lookup by that key throws, which SetCursor catches.
    ''' </summary>
    Public colCursor As New Collection
    Public bgwPaint As BackgroundWorker

    Private _DSZ_Layout As DousenzuLayout

    Public ActKuikiDefineID As String
    Public ActLabelDefineID As String
    ''' <summary>
    ''' Smallest label size in absolute units. New labels start at this size, and a drag in
    ''' AddKouteiLabel mode resizes a label only when both sides end up larger than it.
    ''' </summary>
    Public LabelMinSize As New SizeF(16, 16)
    Public IsMouseDown As Boolean
    ''' <summary>
    ''' Set by edits during a mouse gesture. MouseUp turns it into one history entry and then clears
    ''' it, so several moves in one drag give a single entry.
    ''' </summary>
    Public IsAddHistory As Boolean
    Public ActSelectionSet As SelectionSet
    ''' <summary>
    ''' Current selection, starting empty. Most selection paths replace it with a one-element array
    ''' (ReDim to index 0), and ReDim to -1 empties it when a click hits nothing.
    ''' </summary>
    Public ArySelectionSet() As SelectionSet = New SelectionSet() {}
    ''' <summary>
    ''' Eight grip points of the selected shape in absolute coordinates, filled by the
    ''' SetSelectionGripPoints_* methods and hit-tested by SetSelectionGripControlMode.
    ''' </summary>
    Public SelectGripPoints As New SelectionGripPoints
    ''' <summary>
    ''' Hit radius for grips in absolute units. Mouse positions are converted to absolute
    ''' coordinates before the test, so on screen the radius grows with zoom: at Scale 2 a grip
    ''' reacts within 16 pixels.
    ''' </summary>
    Public GripRange As Single = 8.0F
    Public IsLockRefreshPaint As Boolean
    ''' <summary>
    ''' Cleared by MargeLayers once a merged image has been produced.
    ''' </summary>
    Public IsPainting As Boolean
#End Region

    Public Property DSZ_Layout As DousenzuLayout
        Get
            Return _DSZ_Layout
        End Get
        Set(ByVal value As DousenzuLayout)
            _DSZ_Layout = value
        End Set
    End Property

#Region "構造体定義"
#End Region

#Region "列挙型の定義"
    ''' <summary>
    ''' Values 0 to 17 are fixed explicitly. The members after them take the next numbers in order,
    ''' so SelectionGripTopLeft is 18 through SelectionGripBottomRight at 26, and AddKouteiItem is
    ''' 27 through AddKouteiKuiki at 30. Adding or reordering members shifts these numbers.
    ''' </summary>
    Public Enum ControlMode
        Pointer = 0                 '選択ポインタ
        Move = 1                '移動ツール
        ZoomIn = 2                 '拡大
        ZoomOut = 3               '縮小
        SetScaleX = 4           'スケール(小)
        SetScaleY = 5           'スケール(長)
        SetDirection = 6                '方向性設定
        AddTextLabel = 7          'ラベルを追加
        DelTextLabel = 8          'ラベルを削除
        SetPrintArea = 9        '印刷範囲の指定
        AddDousen = 10        '動線を追加
        DelDousen = 11        '動線を削除

        ShapeRectangle = 12
        ShapeEllipse = 13
        ShapeHalfEllipseRectangle = 14
        ShapeRoundedRectangle = 15
        Text = 16
        SelectionGripRotation = 17

        ''' <summary>
        ''' The nine grip modes are set only by hovering (SetSelectionGripControlMode), never picked
        ''' as a tool. MouseDown and MouseMove branch on them to resize the active selection instead
        ''' of running the picked tool.
        ''' </summary>
        SelectionGripTopLeft
        SelectionGripTopMid
        SelectionGripTopRight
        SelectionGripMidLeft
        SelectionGripMidMid
        SelectionGripMidRight
        SelectionGripBottomLeft
        SelectionGripBottomMid
        SelectionGripBottomRight

        AddKouteiItem
        SetKouteiItem
        AddKouteiLabel
        AddKouteiKuiki
    End Enum

    Public Enum GripPointType
        Unknown = 0
        Shape = 1
        KouteiItem = 2
    End Enum

    Public Enum KuikiType
        None = 0
        Tool = 1
        Header = 2
        Kuiki = 3
    End Enum
#End Region

#Region "Drawing.PointF配列、構造体定義"
    ''' <summary>
    ''' Grip positions around a selection rectangle. There is no centre point, so no hover sets
    ''' SelectionGripMidMid.
    ''' </summary>
    Public Structure SelectionGripPoints
        Public TopLeft As PointF
        Public TopMid As PointF
        Public TopRight As PointF
        Public MidLeft As PointF
        Public MidRight As PointF
        Public BottomLeft As PointF
        Public BottomMid As PointF
        Public BottomRight As PointF
    End Structure
    Public Structure GripPoints
        Public Type As GripPointType
        Public Points() As PointF
    End Structure
#End Region

    ''' <summary>
    ''' Resets view and selection, hooks the render worker's events, loads cursors, then creates
    ''' LayerSet. RefreshKouteihyou and MargeLayers both read LayerSet, so no render may start
    ''' before the constructor has finished.
    ''' </summary>
    Public Sub New()
        Initialize()

        ' Cancellation must be enabled because RefreshKouteihyou cancels a running render and
        ' relies on the completion handler to start a new one.
        bgwPaint = New System.ComponentModel.BackgroundWorker()
        bgwPaint.WorkerReportsProgress = True
        bgwPaint.WorkerSupportsCancellation = True
        '関連付け
        AddHandler bgwPaint.DoWork, AddressOf bgwPaint_DoWork
        AddHandler bgwPaint.ProgressChanged, AddressOf bgwPaint_ProgressChanged
        AddHandler bgwPaint.RunWorkerCompleted, AddressOf bgwPaint_RunWorkerCompleted

        LoadCursors()
        LayerSet = New LayerSetItem_Kouteihyou
    End Sub
    ''' <summary>
    ''' Resets the view through DisplaySet.Initialize and drops any selection. It does not touch
    ''' layers or cursors.
    ''' </summary>
    Public Sub Initialize()
        Me.DisplaySet.Initialize()
        ArySelectionSet = New SelectionSet() {}
    End Sub
    ''' <summary>
    ''' Loads each cursor named in AryCurName from the assembly's embedded resources under
    ''' Resource_Cursor. A name with no matching stream is skipped quietly, so SetCursor must
    ''' tolerate missing keys.
    ''' </summary>
    Public Sub LoadCursors()
        Dim Cur As Cursor
        Dim Strm As IO.Stream
        Dim Asm As System.Reflection.Assembly = Me.GetType.Assembly

        For Each Name In AryCurName
            Strm = General.GetResourceStream(Asm, Resource_Cursor, Name)
            If Not IsNothing(Strm) Then
                Cur = New Cursor(Strm)
                colCursor.Add(Cur, Name)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Maps ActiveControlMode to a cursor: standard cursors for pointer, move, shape tools and
    ''' grips (diagonal grips get the matching diagonal resize cursor), loaded cursors for zoom and
    ''' rotation, and Default for everything else.
    ''' </summary>
    Public Sub SetCursor(ByRef Control As Control)
        If Not IsNothing(Control) Then
            Try
                Select Case Me.ActiveControlMode
                    Case ControlMode.Pointer : Control.Cursor = Cursors.Arrow
                    Case ControlMode.Move : Control.Cursor = Cursors.SizeAll
                    Case ControlMode.ZoomIn : Control.Cursor = CType(colCursor(curName_ZoomIn), Cursor)
                    Case ControlMode.ZoomOut : Control.Cursor = CType(colCursor(curName_ZoomOut), Cursor)
                    Case ControlMode.SelectionGripRotation : Control.Cursor = CType(colCursor(curName_Rotation), Cursor)
                    Case ControlMode.ShapeRectangle, ControlMode.ShapeEllipse, ControlMode.ShapeHalfEllipseRectangle, ControlMode.ShapeRoundedRectangle
                        Control.Cursor = Cursors.Cross
                    Case ControlMode.SelectionGripTopLeft
                        Control.Cursor = Cursors.SizeNWSE
                    Case ControlMode.SelectionGripTopMid
                        Control.Cursor = Cursors.SizeNS
                    Case ControlMode.SelectionGripTopRight
                        Control.Cursor = Cursors.SizeNESW
                    Case ControlMode.SelectionGripMidLeft, ControlMode.SelectionGripMidRight
                        Control.Cursor = Cursors.SizeWE
                    Case ControlMode.SelectionGripBottomLeft
                        Control.Cursor = Cursors.SizeNESW
                    Case ControlMode.SelectionGripBottomMid
                        Control.Cursor = Cursors.SizeNS
                    Case ControlMode.SelectionGripBottomRight
                        Control.Cursor = Cursors.SizeNWSE
                    ' MidMid has no statement of its own, so the control keeps the cursor it
                    ' already had.
                    Case ControlMode.SelectionGripMidMid

                    Case Else
                        '通常カーソル
                        Control.Cursor = Cursors.Default
                End Select

            Catch ex As Exception
                ' A cursor missing from colCursor makes the keyed lookup throw, and the control
                ' then gets the default cursor instead.
                Control.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns the eight border points of the rectangle in clockwise order from top-left: top-left,
    ''' top-mid, top-right, mid-right, bottom-right, bottom-mid, bottom-left, mid-left. For X=0,
    ''' Y=0, W=40, H=20 that gives (0,0),(20,0),(40,0),(40,10),(40,20),(20,20),(0,20),(0,10).
    ''' </summary>
    Public Function GetGripPoints_KouteiLabel(ByVal X As Single, ByVal Y As Single, ByVal W As Single, ByVal H As Single,
                     ByVal Deg As Single, ByVal DisplaySet As DisplaySet) As PointF()
        Dim j As Integer
        Dim rtn(7) As PointF
        '左上～左下まで順番に8点をとってくるルーチン
        j = 0
        rtn(0).X = X : rtn(0).Y = Y
        rtn(1).X = X + W / 2 : rtn(1).Y = Y
        rtn(2).X = X + W : rtn(2).Y = Y
        rtn(3).X = X + W : rtn(3).Y = Y + H / 2
        rtn(4).X = X + W : rtn(4).Y = Y + H
        rtn(5).X = X + W / 2 : rtn(5).Y = Y + H
        rtn(6).X = X : rtn(6).Y = Y + H
        rtn(7).X = X : rtn(7).Y = Y + H / 2

        Return rtn
    End Function
    ''' <summary>
    ''' Gives the same eight points, in the same clockwise order, as the label version above.
    ''' </summary>
    Public Function GetGripPoints_KouteiItem(ByVal X As Single, ByVal Y As Single, ByVal W As Single, ByVal H As Single,
                     ByVal Deg As Single, ByVal DisplaySet As DisplaySet) As PointF()
        Dim j As Integer
        Dim rtn(7) As PointF
        '左上～左下まで順番に8点をとってくるルーチン
        j = 0
        rtn(0).X = X : rtn(0).Y = Y
        rtn(1).X = X + W / 2 : rtn(1).Y = Y
        rtn(2).X = X + W : rtn(2).Y = Y
        rtn(3).X = X + W : rtn(3).Y = Y + H / 2
        rtn(4).X = X + W : rtn(4).Y = Y + H
        rtn(5).X = X + W / 2 : rtn(5).Y = Y + H
        rtn(6).X = X : rtn(6).Y = Y + H
        rtn(7).X = X : rtn(7).Y = Y + H / 2

        Return rtn
    End Function
    ''' <summary>
    ''' Arrow keys nudge the selected labels, or scroll the view when nothing is selected. Delete
    ''' removes the selection, Ctrl+Z undoes and Ctrl+Shift+Z redoes.
    ''' </summary>
    Public Sub PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
        If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
            If ArySelectionSet.Length > 0 Then
                Dim ofst As Single = 10
                ' The 1-unit step applies only when Ctrl is the sole modifier, because Modifiers
                ' is compared for equality. Ctrl+Shift+Arrow still moves 10.
                If e.Modifiers = Keys.Control Then ofst = 1
                Dim MovePoint As SizeF
                If e.KeyCode = Keys.Up Then
                    MovePoint = New Size(0, -ofst)
                ElseIf e.KeyCode = Keys.Down Then
                    MovePoint = New Size(0, ofst)
                ElseIf e.KeyCode = Keys.Left Then
                    MovePoint = New Size(-ofst, 0)
                ElseIf e.KeyCode = Keys.Right Then
                    MovePoint = New Size(ofst, 0)
                End If
                ' Only label selections move. Other selection types in the array pass through the
                ' loop unchanged, but the view is still refreshed afterwards.
                For Each SelectSet As SelectionSet In ArySelectionSet
                    Select Case SelectSet.Type
                        Case SelectionType.LabelItem
                            Dim StaffRowIndex As Integer = CInt(SelectSet.DR("StaffRowIndex"))
                            Dim CoordinatesRateY As Single = CSng(SelectSet.DR("CoordinatesRateY"))
                            Dim CoordinatesTime As DateTime = CDate(SelectSet.DR("CoordinatesTime"))

                            Dim HinagataInfo As MSP_HinagataInfo = MSP.KTH.HinagataInfo
                            Dim KouteihyouArea As MSP_KouteihyouArea = MSP.KTH.KouteihyouArea
                            ' Rebuilds the label's absolute position from its stored row, time and
                            ' row-relative Y. The offset is added in absolute units, so one key
                            ' press moves 10 units whatever the zoom.
                            Dim CoordinatesLocation As PointF = KouteihyouArea.GetCoordinates_FromTimeAndRateY(StaffRowIndex, CoordinatesTime, CoordinatesRateY, HinagataInfo)
                            Dim MovedPoint As New PointF(CoordinatesLocation.X + MovePoint.Width, CoordinatesLocation.Y + MovePoint.Height)


                            ' MoveLabel expects a screen location and converts it back to absolute
                            ' itself, so the nudged point is converted to screen coordinates
                            ' first.
                            Dim MovedLocationPoint As PointF = DisplaySet.GetRelationalLocation(MovedPoint, DisplaySet.Offset, DisplaySet.Scale)

                            ' MoveLabel adds OffsetSize to the point, so it is zeroed here to stop
                            ' an offset left over from an earlier drag being added to the nudge.
                            SelectSet.OffsetSize.Width = 0
                            SelectSet.OffsetSize.Height = 0
                            MSP.KTH.Layout.MoveLabel(MovedLocationPoint, SelectSet, HinagataInfo, KouteihyouArea)
                    End Select
                Next
            Else
                ' With nothing selected, Up and Down scroll one wheel step vertically, and Left
                ' and Right scroll one step horizontally (the True argument).
                If e.KeyCode = Keys.Up Then
                    DisplaySet.WheelMove(1, False)
                ElseIf e.KeyCode = Keys.Down Then
                    DisplaySet.WheelMove(-1, False)
                ElseIf e.KeyCode = Keys.Left Then
                    DisplaySet.WheelMove(1, True)
                ElseIf e.KeyCode = Keys.Right Then
                    DisplaySet.WheelMove(-1, True)
                End If
            End If
            RefreshKouteihyou()
        ElseIf e.KeyCode = Keys.Delete Then
            DeleteSelectionSet()
        Else
            ' Redo needs exactly Ctrl+Shift and undo exactly Ctrl, and each runs only while the
            ' history reports that step is available.
            Select Case e.KeyCode
                Case Keys.Z
                    If e.Modifiers = (Keys.Control Or Keys.Shift) AndAlso MSP.HST.IsEnableRedo Then
                        MSP.HST.ReDo()
                    ElseIf e.Modifiers = Keys.Control AndAlso MSP.HST.IsEnableUndo Then
                        MSP.HST.UnDo()
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Calls Delete on the row of each selected item that has one, empties the selection, then
    ''' repaints the item, label and selection layers on the UI thread and merges them, without
    ''' going through the background worker.
    ''' </summary>
    Public Sub DeleteSelectionSet()
        For Each SelectionSet As SelectionSet In ArySelectionSet
            If Not IsNothing(SelectionSet) AndAlso Not IsNothing(SelectionSet.DR) Then
                SelectionSet.DR.Delete()
                SelectionSet = Nothing
            End If
        Next
        ArySelectionSet = New SelectionSet() {}

        PaintContent(Nothing, LayerSet.KouteihyouItems, Me.DisplaySet)
        PaintContent(Nothing, LayerSet.KouteihyouLabels, Me.DisplaySet)
        PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
        MargeLayers()
    End Sub
    ''' <summary>
    ''' Stores the Kuiki that AddKouteiKuiki mode writes onto the next clicked item.
    ''' </summary>
    Public Sub SetKuikiID(ByVal KuikiID As String)
        ActKuikiDefineID = KuikiID
    End Sub
    ''' <summary>
    ''' Draws one Kuiki block. The fill comes from the definition's BackColor hex value, the border
    ''' is a black 1-pixel line, and the caption is centred on the rectangle's midpoint in 9-point
    ''' text in the main form's font. Nothing is drawn when KuikiID matches no definition.
    ''' </summary>
    Public Sub PaintKuiki(ByVal gr As Graphics, ByVal KuikiID As String, ByVal X As Single, ByVal Y As Single, ByVal W As Single, ByVal H As Single, ByVal IsDisplayCaption As Boolean)
        ' Rows.Find looks up by the table's primary key, so DT_KuikiDefine must have one on the ID
        ' column.
        Dim drKuikiDefine As DataRow = MSP.KTH.KuikiDefine.DT_KuikiDefine.Rows.Find(KuikiID)

        If Not IsNothing(drKuikiDefine) Then
            gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            Dim fontsize As Single = 9
            Dim fnt As New Font(FrmMain.Font.Name, fontsize)
            Dim strName As String = drKuikiDefine.Item("Caption").ToString
            Dim lineWdth As Single = 1.0F
            Dim fillcolor As String = drKuikiDefine.Item("BackColor").ToString

            Dim Pn As New Pen(Color.Black, lineWdth)
            Dim foreColor As New SolidBrush(Color.Black)
            Dim backstyle As New SolidBrush(General_Graphics.GetColor_fromHexColor(fillcolor))
            Dim rect As New RectangleF(X, Y, W, H)
            gr.FillRectangle(backstyle, rect)
            gr.DrawRectangle(Pn, rect.X, rect.Y, rect.Width, rect.Height)
            ' Both alignments are Center and the point passed is the rectangle's centre, so the
            ' text is centred on that point and is not clipped to the rectangle.
            If IsDisplayCaption = True AndAlso Not strName = "" Then gr.DrawString(strName, fnt, foreColor, rect.X + rect.Width / 2, rect.Y + rect.Height / 2, sf)

            sf.Dispose()
            fnt.Dispose()
            Pn.Dispose()
            foreColor.Dispose()
            backstyle.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Writes the Kuiki column of the given item row directly. Repainting the item layer is the
    ''' caller's job.
    ''' </summary>
    Public Sub SetKuikiToKouteiItem(ByVal KuikiID As String, ByVal DR_KouteiItem As DataRow)
        DR_KouteiItem("Kuiki") = KuikiID
    End Sub
    ''' <summary>
    ''' Stores the label definition that AddKouteiLabel mode uses for the next label it creates.
    ''' </summary>
    Public Sub SetLabelID(ByVal LabelID As String)
        ActLabelDefineID = LabelID
    End Sub
    ''' <summary>
    ''' Puts a label at a screen location. The location is converted to absolute coordinates plus
    ''' the selection's OffsetSize, then stored as a staff row, a time and a Y ratio inside that
    ''' row, so the label follows the row and time grid rather than fixed pixels.
    ''' </summary>
    Public Sub MoveLabel(ByVal Location As PointF, ByRef selectionSet As SelectionSet, ByVal HI As MSP_HinagataInfo, ByVal KA As MSP_KouteihyouArea)
        Dim AbsoluteCoordinates As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)
        Dim MovedPoint As New PointF(AbsoluteCoordinates.X + selectionSet.OffsetSize.Width, AbsoluteCoordinates.Y + selectionSet.OffsetSize.Height)
        ' The staff row comes from the raw screen location, but the time and Y ratio come from the
        ' offset point, so a large OffsetSize can pair a row with a Y ratio outside 0 to 1.
        Dim StaffRowIndex As Integer = KA.GetStaffRowIndex(Location, Me.DisplaySet)
        ' Top edge of the target row: rows are stacked at DefaultRowHeight from Kouteihyou_Y. For
        ' example, row 3 with a row height of 20 starts 60 units below Kouteihyou_Y.
        Dim StaffAreaY As Single = KA.Kouteihyou_Y + MSP_KouteihyouArea.DefaultRowHeight * StaffRowIndex
        Dim StaffAreaH As Single = MSP_KouteihyouArea.DefaultRowHeight
        Dim CoordinatesTime As DateTime = MSP.KTH.KouteihyouArea.GetTime(MovedPoint, HI, False)
        Dim CoordinatesRateY As Single = MSP.KTH.KouteihyouArea.GetCoordinatesRateY(MovedPoint.Y, StaffAreaY, StaffAreaH)
        Dim DR As DataRow = selectionSet.DR

        Dim KondateStaff As Object() = MSP.KTH.HinagataInfo.GetKondateStaffSubIndex_fromStaffRowIndex(StaffRowIndex)
        Dim KondateID As String = ""
        Dim StaffSubIndex As Integer = -1
        ' When the row maps to no Kondate staff, the label is stored with an empty KondateID and
        ' StaffSubIndex -1.
        If Not IsNothing(KondateStaff) Then
            KondateID = CStr(KondateStaff(0))
            StaffSubIndex = CInt(KondateStaff(1))
        End If
        selectionSet.DR("KondateID") = KondateID
        selectionSet.DR("StaffSubIndex") = StaffSubIndex
        DR("StaffRowIndex") = StaffRowIndex
        DR("CoordinatesTime") = CoordinatesTime
        DR("CoordinatesRateY") = CoordinatesRateY
        selectionSet.Rect.X = MovedPoint.X
        selectionSet.Rect.Y = MovedPoint.Y
        ' The rectangle is rebuilt from the updated row values, so the X and Y just assigned are
        ' replaced by the position computed from row, time and ratio.
        selectionSet.Rect = MSP.KTH.KouteihyouArea.GetKouteiLabelRect(selectionSet.DR, HI)

        ' Moving a label makes it the only selection and recomputes its grips, so hover grip
        ' detection follows the label.
        ReDim ArySelectionSet(0)
        ArySelectionSet(0) = selectionSet
        SetSelectionGripPoints_KouteiLabel(selectionSet, DisplaySet)
    End Sub
    ''' <summary>
    ''' Draws one label from its definition: the shape chosen by LabelType, the line colour and
    ''' width, the fill, and centred text clipped to the rectangle. Nothing is drawn when the
    ''' definition is missing or LabelType is DBNull.
    ''' </summary>
    Public Sub PaintLabel(ByVal gr As Graphics, ByVal LabelID As String, ByVal X As Single, ByVal Y As Single, ByVal W As Single, ByVal H As Single)
        Dim drLabelDefine As DataRow = MSP.KTH.LabelDefine.DT_LabelDefine.Rows.Find(LabelID)

        If Not IsNothing(drLabelDefine) Then
            If Not IsDBNull(drLabelDefine("LabelType")) Then
                gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                ' FontSize must parse to a positive number, since Val yields 0 for text that is
                ' not numeric and Font does not accept a size of 0.
                Dim fontsize As Single = CSng(Val(drLabelDefine("FontSize").ToString))
                Dim fnt As New Font(FrmMain.Font.Name, fontsize)
                Dim strName As String = drLabelDefine("LabelText").ToString
                Dim lineWdth As Single = CSng(Val(drLabelDefine("LineWidth").ToString))
                Dim linecolor As String = drLabelDefine("LineColor").ToString
                Dim forecolor As String = drLabelDefine("ForeColor").ToString
                Dim backcolor As String = drLabelDefine("BackColor").ToString

                Dim Pn As New Pen(General_Graphics.GetColor_fromHexColor(linecolor), lineWdth)
                Dim foreColorBrush As New SolidBrush(General_Graphics.GetColor_fromHexColor(forecolor))
                Dim backcolorBrush As New SolidBrush(General_Graphics.GetColor_fromHexColor(backcolor))
                Dim rect As New RectangleF(X, Y, W, H)

                ' Each of the two recognised LabelType values selects an ellipse or a rectangle.
                ' Any other value draws no shape, but the text below is still drawn.
                Select Case drLabelDefine("LabelType").ToString
                    Case "楕円"
                        gr.FillEllipse(backcolorBrush, rect)
                        gr.DrawEllipse(Pn, rect)
                    Case "四角形"
                        gr.FillRectangle(backcolorBrush, rect)
                        gr.DrawRectangle(Pn, rect.X, rect.Y, rect.Width, rect.Height)
                End Select
                ' Each space becomes a line break, so every word goes on its own line: "A B" is
                ' drawn as two lines.
                If Not strName = "" Then gr.DrawString(strName.Replace(" ", vbCrLf), fnt, foreColorBrush, rect, sf)

                sf.Dispose()
                fnt.Dispose()
                Pn.Dispose()
                foreColorBrush.Dispose()
                backcolorBrush.Dispose()
            End If
        End If
    End Sub
    '--------------------------------------------------
    'マウスイベント関係
    '--------------------------------------------------
    Public Sub MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Public Sub MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' Double-click in pointer mode opens an editor for the selected object. It acts only when
    ''' something is already selected, which the first click's MouseDown has usually done, and the
    ''' type of the first selection picks the editor.
    ''' </summary>
    Public Sub MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Select Case ActiveControlMode
            Case ControlMode.Pointer
                If ArySelectionSet.Length > 0 Then
                    Select Case ArySelectionSet(0).Type
                        Case SelectionType.PointBox
                            ' The click point is hit-tested again, and the dialog runs only if a
                            ' point box is there. The point box text is held on KouteihyouArea
                            ' itself, not on a selection row.
                            ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_PointBoxFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                            If ActSelectionSet.Type = SelectionType.PointBox Then
                                ReDim ArySelectionSet(0)
                                ArySelectionSet(0) = ActSelectionSet
                                Using fPointBox As New frmPointBox
                                    With MSP.KTH.KouteihyouArea
                                        fPointBox.TextBox1.Text = .PointBoxText
                                        If fPointBox.ShowDialog() = DialogResult.OK Then
                                            .PointBoxText = fPointBox.TextBox1.Text
                                            ActSelectionSet.Rect = .PointBoxRect

                                            PaintContent(Nothing, LayerSet.HinagataInfo, Me.DisplaySet)
                                            PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                                            MargeLayers()
                                        End If
                                    End With
                                End Using
                            End If

                        Case SelectionType.KouteiItem
                            '工程項目を選択
                            ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_KouteiItemFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                            If IsNothing(ActSelectionSet) Then Exit Sub
                            If ActSelectionSet.Type = SelectionType.KouteiItem Then
                                ReDim ArySelectionSet(0)
                                ArySelectionSet(0) = ActSelectionSet
                                ' The dialog is filled from the item row. Minutes are padded to
                                ' two digits and hours are not, so 9:05 shows as "9" and "05".
                                Using fSetKtInfo As New frmSetKouteiItem
                                    With MSP.KTH.HinagataInfo
                                        Dim startTime As DateTime = CDate(ActSelectionSet.DR("StartTime"))
                                        Dim endTime As DateTime = CDate(ActSelectionSet.DR("EndTime"))
                                        Dim concatRowCount As Integer = CInt(ActSelectionSet.DR("ConcatRowCount"))
                                        fSetKtInfo.txtKouteiCaption.Text = ActSelectionSet.DR("Caption").ToString
                                        fSetKtInfo.cmbFontSize.Text = CStr(Val(ActSelectionSet.DR("FontSize").ToString))
                                        fSetKtInfo.txtStartHour.Text = CStr(startTime.Hour)
                                        fSetKtInfo.txtStartMinute.Text = Format(startTime.Minute, "00")
                                        fSetKtInfo.txtEndHour.Text = CStr(endTime.Hour)
                                        fSetKtInfo.txtEndMinute.Text = Format(endTime.Minute, "00")
                                        If fSetKtInfo.ShowDialog() = DialogResult.OK Then
                                            ActSelectionSet.DR("Caption") = fSetKtInfo.txtKouteiCaption.Text
                                            ActSelectionSet.DR("FontSize") = CSng(Val(fSetKtInfo.cmbFontSize.Text))
                                            ' The new times always fall on MealServiceDay,
                                            ' whatever date the old values had. Hour or minute
                                            ' text that is not numeric becomes 0 through Val.
                                            startTime = New Date(.MealServiceDay.Year, .MealServiceDay.Month, .MealServiceDay.Day, CInt(Val(fSetKtInfo.txtStartHour.Text)), CInt(Val(fSetKtInfo.txtStartMinute.Text)), 0)
                                            endTime = New Date(.MealServiceDay.Year, .MealServiceDay.Month, .MealServiceDay.Day, CInt(Val(fSetKtInfo.txtEndHour.Text)), CInt(Val(fSetKtInfo.txtEndMinute.Text)), 0)
                                            ActSelectionSet.DR("StartTime") = startTime
                                            ActSelectionSet.DR("EndTime") = endTime
                                            ' ConcatRowCount is read before the dialog opens. The
                                            ' dialog does not edit it, so the item keeps its row
                                            ' span and only its time range and rectangle change.
                                            ActSelectionSet.Rect = MSP.KTH.KouteihyouArea.GetRectangle(ActSelectionSet.StaffRowIndex, concatRowCount, startTime, endTime, MSP.KTH.HinagataInfo)

                                            PaintContent(Nothing, LayerSet.KouteihyouItems, Me.DisplaySet)
                                            PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                                            MargeLayers()

                                        End If

                                    End With
                                End Using
                            End If
                        ' A selected label goes through the point-box lookup, and the dialog opens
                        ' only when that lookup returns a PointBox at the click point.
                        Case SelectionType.LabelItem
                            ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_PointBoxFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                            If IsNothing(ActSelectionSet) Then Exit Sub
                            If ActSelectionSet.Type = SelectionType.PointBox Then
                                ReDim ArySelectionSet(0)
                                ArySelectionSet(0) = ActSelectionSet
                                Using fPointBox As New frmPointBox
                                    With MSP.KTH.KouteihyouArea
                                        fPointBox.TextBox1.Text = .PointBoxText
                                        If fPointBox.ShowDialog() = DialogResult.OK Then
                                            .PointBoxText = fPointBox.TextBox1.Text
                                            ActSelectionSet.Rect = .PointBoxRect

                                            PaintContent(Nothing, LayerSet.HinagataInfo, Me.DisplaySet)
                                            PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                                            MargeLayers()
                                        End If
                                    End With
                                End Using
                            End If
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Left button only. It sets IsMouseDown for MouseMove and MouseUp, then runs the picked tool,
    ''' and finally records anchors for a grip drag: times for items, absolute mouse coordinates for
    ''' labels.
    ''' </summary>
    Public Sub MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ucKTH_DOC As ucKouteihyou_Document = CType(sender, ucKouteihyou_Document)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            IsMouseDown = True
            DisplaySet.LastMouseMoveLocation = e.Location
            Select Case ActiveControlMode
                Case ControlMode.Pointer
                    '選択図形を選択状態に入れる
                    ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_KouteiLabelFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                    ' Hit-testing runs in priority order: a label first, then a process item, then
                    ' a point box. Only the first match becomes the selection, so a label on top
                    ' of an item shadows the item.
                    If Not IsNothing(ActSelectionSet) AndAlso ActSelectionSet.Type = SelectionType.LabelItem Then
                        ReDim ArySelectionSet(0)
                        ArySelectionSet(0) = ActSelectionSet
                        SetSelectionGripPoints_KouteiLabel(ActSelectionSet, DisplaySet)
                    Else
                        '工程項目を選択
                        ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_KouteiItemFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                        If Not IsNothing(ActSelectionSet) AndAlso ActSelectionSet.Type = SelectionType.KouteiItem Then
                            ReDim ArySelectionSet(0)
                            ArySelectionSet(0) = ActSelectionSet
                            SetSelectionGripPoints_KouteiItem(ActSelectionSet, DisplaySet)
                        Else
                            ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_PointBoxFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                            If Not IsNothing(ActSelectionSet) AndAlso ActSelectionSet.Type = SelectionType.PointBox Then
                                ReDim ArySelectionSet(0)
                                ArySelectionSet(0) = ActSelectionSet
                            Else
                                ' Nothing was hit, so the selection becomes an empty array. Length
                                ' is then 0, which turns off grip hover detection in MouseMove.
                                ReDim ArySelectionSet(-1)
                            End If
                        End If
                    End If

                    ' Only the selection layer changes on a click, so only that layer is repainted
                    ' before merging.
                    PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                    MargeLayers()

                Case ControlMode.Move
                Case ControlMode.ZoomIn
                    ' Zooming steps the scale around the clicked point and then starts a full
                    ' background render, because the layer images were drawn for the old scale.
                    DisplaySet.Zoom(1, e.Location)
                    RefreshKouteihyou()
                Case ControlMode.ZoomOut
                    DisplaySet.Zoom(-1, e.Location)
                    RefreshKouteihyou()

                Case ControlMode.SelectionGripTopLeft, ControlMode.SelectionGripTopMid, ControlMode.SelectionGripTopRight,
                    ControlMode.SelectionGripMidLeft, ControlMode.SelectionGripMidMid, ControlMode.SelectionGripMidRight,
                    ControlMode.SelectionGripBottomLeft, ControlMode.SelectionGripBottomMid, ControlMode.SelectionGripBottomRight

                Case ControlMode.AddKouteiItem
                    'まず工程がある場所にマウスが落ちているか調べる
                    ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_fromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                    ' A new item can start only on an empty time cell, that is, a hit of type
                    ' Time. Its range is the earlier start and the later end of the md
                    ' (mouse-down) and mm (mouse-move) slots the hit-test filled in.
                    If Not IsNothing(ActSelectionSet) AndAlso ActSelectionSet.Type = SelectionType.Time Then
                        Dim startTime As DateTime
                        Dim endTime As DateTime
                        If ActSelectionSet.mdStartTime < ActSelectionSet.mmStartTime Then
                            startTime = ActSelectionSet.mdStartTime
                        Else
                            startTime = ActSelectionSet.mmStartTime
                        End If
                        If ActSelectionSet.mdEndTime < ActSelectionSet.mmEndTime Then
                            endTime = ActSelectionSet.mmEndTime
                        Else
                            endTime = ActSelectionSet.mdEndTime
                        End If
                        ' The Time hit becomes the new item's selection. MouseMove in
                        ' AddKouteiItem mode then stretches this same selection while the button
                        ' is held.
                        ActSelectionSet.Type = SelectionType.KouteiItem
                        ' The row starts one staff row tall with a fixed default caption. Setting
                        ' IsAddHistory makes MouseUp record the addition once, after any
                        ' stretching.
                        ActSelectionSet.DR = MSP.KTH.KouteihyouItems.AddDataRow(ActSelectionSet.KondateID, ActSelectionSet.StaffSubIndex, ActSelectionSet.StaffRowIndex, 1, "工程", startTime, endTime)
                        IsAddHistory = True
                        ReDim ArySelectionSet(0)
                        ArySelectionSet(0) = ActSelectionSet
                        SetSelectionGripPoints_KouteiItem(ActSelectionSet, Me.DisplaySet)
                        PaintContent(Nothing, LayerSet.KouteihyouItems, Me.DisplaySet)
                        PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                        MargeLayers()
                    End If
                Case ControlMode.AddKouteiLabel
                    'まず工程項目がある場所にマウスが落ちているか調べる
                    ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_fromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                    If Not IsNothing(ActSelectionSet) AndAlso ActSelectionSet.Type = SelectionType.Time Then
                        ActSelectionSet.Type = SelectionType.LabelItem
                        ' The label is anchored at the time and row-relative Y of the press point
                        ' and starts at the minimum size. Dragging in MouseMove then grows it from
                        ' mdCoordinatesX/Y.
                        ActSelectionSet.DR = MSP.KTH.KouteihyouLabels.AddDataRow(ActLabelDefineID, ActSelectionSet.KondateID, ActSelectionSet.StaffSubIndex, ActSelectionSet.StaffRowIndex, ActSelectionSet.mdCoordinatesTime, ActSelectionSet.mdCoordinatesRateY, LabelMinSize.Width, LabelMinSize.Width)
                        IsAddHistory = True
                        ActSelectionSet.Rect = MSP.KTH.KouteihyouArea.GetKouteiLabelRect(ActSelectionSet.DR, MSP.KTH.HinagataInfo)
                        ReDim ArySelectionSet(0)
                        ArySelectionSet(0) = ActSelectionSet
                        SetSelectionGripPoints_KouteiLabel(ActSelectionSet, Me.DisplaySet)

                        PaintContent(Nothing, LayerSet.KouteihyouLabels, Me.DisplaySet)
                        PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                        MargeLayers()
                    End If

                Case ControlMode.AddKouteiKuiki
                    ' In Kuiki mode only a click on a process item changes anything: it gets
                    ' ActKuikiDefineID written into its Kuiki column and the item layer is
                    ' repainted. Clicks on time, capacity or staff cells do nothing.
                    ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_KouteiItemFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                    Select Case ActSelectionSet.Type
                        Case SelectionType.Time, SelectionType.CapacityDefine, SelectionType.StaffDefine

                        Case SelectionType.KouteiItem
                            '工程項目が選ばれていたら
                            ActSelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_KouteiItemFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                            If Not IsNothing(ActSelectionSet) Then
                                Select Case ActSelectionSet.Type
                                    Case SelectionType.KouteiItem
                                        SetKuikiToKouteiItem(ActKuikiDefineID, ActSelectionSet.DR)
                                        PaintContent(Nothing, LayerSet.KouteihyouItems, Me.DisplaySet)
                                    Case Else
                                        'ピックは図形なので何もしない
                                End Select
                            End If
                        Case SelectionType.LabelItem
                        Case SelectionType.PointBox
                    End Select
                    ' The merge runs even when nothing changed, so the screen image is rebuilt
                    ' after every Kuiki-mode click.
                    MargeLayers()

                Case ControlMode.SetKouteiItem
                Case ControlMode.SelectionGripMidMid
            End Select
            '図形を動かすために
            '最初にマウスダウンした座標を記録しておく
            If ActiveControlMode = ControlMode.SelectionGripTopLeft OrElse ActiveControlMode = ControlMode.SelectionGripTopMid OrElse ActiveControlMode = ControlMode.SelectionGripTopRight OrElse
            ActiveControlMode = ControlMode.SelectionGripMidLeft OrElse ActiveControlMode = ControlMode.SelectionGripMidMid OrElse ActiveControlMode = ControlMode.SelectionGripMidRight OrElse
            ActiveControlMode = ControlMode.SelectionGripBottomLeft OrElse ActiveControlMode = ControlMode.SelectionGripBottomMid OrElse ActiveControlMode = ControlMode.SelectionGripBottomRight Then
                ' The grip mode is set by the hover in MouseMove before the press. For labels, the
                ' absolute press point is stored as the baseline for the width and height deltas
                ' in MoveGrip_LabelItem.
                If ActSelectionSet.Type = SelectionType.LabelItem Then
                    SetMouseDownCoordinates_LabelGripPoint(e.Location, ActSelectionSet)
                End If
            End If

            Select Case ActiveControlMode
                ' Left grips anchor an item's right edge: mdEndTime is the current end and
                ' mdStartTime one display interval before it. MoveGrip_KouteiItem then takes min
                ' and max against the mouse slot, so the item can be dragged past its own end and
                ' flips around the anchor.
                Case ControlMode.SelectionGripTopLeft, ControlMode.SelectionGripMidLeft, ControlMode.SelectionGripBottomLeft
                    If ActSelectionSet.Type = SelectionType.KouteiItem Then
                        ActSelectionSet.mdEndTime = CDate(ActSelectionSet.DR("EndTime"))
                        ActSelectionSet.mdStartTime = ActSelectionSet.mdEndTime.AddMinutes(-MSP.KTH.HinagataInfo.TimeDisplayInterval)
                    ElseIf ActSelectionSet.Type = SelectionType.LabelItem Then
                        SetMouseDownCoordinates_LabelGripPoint(e.Location, ActSelectionSet)
                    End If
                ' Right grips anchor the left edge: mdStartTime is the current start and mdEndTime
                ' one interval after it. With a 15-minute interval and an item at 10:00-11:00, the
                ' anchor is 10:00-10:15.
                Case ControlMode.SelectionGripTopRight, ControlMode.SelectionGripMidRight, ControlMode.SelectionGripBottomRight
                    If ActSelectionSet.Type = SelectionType.KouteiItem Then
                        ActSelectionSet.mdStartTime = CDate(ActSelectionSet.DR("StartTime"))
                        ActSelectionSet.mdEndTime = ActSelectionSet.mdStartTime.AddMinutes(MSP.KTH.HinagataInfo.TimeDisplayInterval)
                    ElseIf ActSelectionSet.Type = SelectionType.LabelItem Then
                        SetMouseDownCoordinates_LabelGripPoint(e.Location, ActSelectionSet)
                    End If
                Case ControlMode.SelectionGripTopMid, ControlMode.SelectionGripBottomMid
                    If ActSelectionSet.Type = SelectionType.LabelItem Then
                        SetMouseDownCoordinates_LabelGripPoint(e.Location, ActSelectionSet)
                    End If
                Case ControlMode.SelectionGripMidMid
                    If ActSelectionSet.Type = SelectionType.LabelItem Then
                        SetMouseDownCoordinates_LabelGripPoint(e.Location, ActSelectionSet)
                    End If
                ' Pointer and Move record where the press happened, so the first drag step
                ' measures from this point.
                Case Else
                    If ActiveControlMode = ControlMode.Pointer OrElse ActiveControlMode = ControlMode.Move Then
                        DisplaySet.LastMouseMoveLocation = e.Location
                    End If
            End Select
        End If

    End Sub
    ''' <summary>
    ''' With the left button held, this applies the current tool or grip drag and redraws the
    ''' control cheaply from the existing layers. Without a held button, it hit-tests grips to
    ''' choose the mode and cursor and updates the status bar with the time range under the mouse.
    ''' </summary>
    Public Sub MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ucKTH_DOC As ucKouteihyou_Document = CType(sender, ucKouteihyou_Document)
        Dim statusUD As Boolean = False

        If IsMouseDown AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            '座標を動かす
            Select Case ActiveControlMode
                ' A pointer drag moves every selected label to the mouse. Selected process items
                ' are not moved by this path, so for an item selection the flags stay False and
                ' only the merge runs.
                Case ControlMode.Pointer
                    Dim IsKouteiItemSelect As Boolean = False
                    Dim IsLabelItemSelect As Boolean = False
                    For Each SelectSet As SelectionSet In ArySelectionSet
                        If Not IsNothing(ActSelectionSet.DR) Then
                            Select Case SelectSet.Type
                                Case SelectionType.KouteiItem
                                Case SelectionType.LabelItem
                                    ' The label is placed at the mouse plus its OffsetSize, so the
                                    ' offset set on the selection decides which part of the label
                                    ' stays under the cursor.
                                    MoveLabel(e.Location, SelectSet, MSP.KTH.HinagataInfo, MSP.KTH.KouteihyouArea)
                                    IsLabelItemSelect = True
                            End Select

                        End If
                    Next
                    If IsKouteiItemSelect Then PaintContent(Nothing, LayerSet.KouteihyouItems, Me.DisplaySet)
                    If IsLabelItemSelect Then PaintContent(Nothing, LayerSet.KouteihyouLabels, Me.DisplaySet)
                    ' Any label move marks the gesture for a single history entry at MouseUp.
                    If IsLabelItemSelect Then IsAddHistory = True
                    If IsKouteiItemSelect OrElse IsLabelItemSelect Then PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)

                    MargeLayers()

                Case ControlMode.Move

                Case ControlMode.ZoomIn
                Case ControlMode.ZoomOut
                Case ControlMode.SetScaleX
                Case ControlMode.SetScaleY
                Case ControlMode.SetDirection
                Case ControlMode.AddTextLabel
                Case ControlMode.DelTextLabel
                Case ControlMode.SetPrintArea
                Case ControlMode.AddDousen
                Case ControlMode.DelDousen
                Case ControlMode.ShapeRectangle, ControlMode.ShapeEllipse, ControlMode.ShapeHalfEllipseRectangle, ControlMode.ShapeRoundedRectangle
                    ' Shape tools only track the mouse here. The absolute point is computed but
                    ' nothing is drawn or stored.
                    DisplaySet.CurrentMouseLocation = e.Location
                    Dim absPoint As PointF = DisplaySet.GetAbsoluteCoordinates(e.Location, DisplaySet.Offset, DisplaySet.Scale)
                Case ControlMode.Text
                Case ControlMode.SelectionGripRotation
                Case ControlMode.SelectionGripTopLeft, ControlMode.SelectionGripTopMid, ControlMode.SelectionGripTopRight,
                    ControlMode.SelectionGripMidLeft, ControlMode.SelectionGripMidMid, ControlMode.SelectionGripMidRight,
                    ControlMode.SelectionGripBottomLeft, ControlMode.SelectionGripBottomMid, ControlMode.SelectionGripBottomRight
                    ' Item grips reshape rows and times through MoveGrip_KouteiItem, and the
                    ' status bar shows the range that results from the md and mm anchor slots.
                    If ActSelectionSet.Type = SelectionType.KouteiItem Then
                        MoveGrip_KouteiItem(e.Location, ActiveControlMode, ActSelectionSet)
                        PaintContent(Nothing, LayerSet.KouteihyouItems, Me.DisplaySet)
                        Dim startTime As DateTime
                        Dim endTime As DateTime
                        ' Start is the earlier of the anchor and mouse starts, and end is the
                        ' later of the two ends. With an anchor of 10:00-10:15 and a mouse slot of
                        ' 11:00-11:15, the range is 10:00-11:15.
                        If ActSelectionSet.mdStartTime < ActSelectionSet.mmStartTime Then
                            startTime = ActSelectionSet.mdStartTime
                        Else
                            startTime = ActSelectionSet.mmStartTime
                        End If
                        If ActSelectionSet.mdEndTime < ActSelectionSet.mmEndTime Then
                            endTime = ActSelectionSet.mmEndTime
                        Else
                            endTime = ActSelectionSet.mdEndTime
                        End If
                        FrmMain.tsStatus_MainLabel.Text = startTime.ToShortTimeString & " - " & endTime.ToShortTimeString
                        statusUD = True
                    ElseIf ActSelectionSet.Type = SelectionType.LabelItem Then
                        MoveGrip_LabelItem(e.Location, ActiveControlMode, ActSelectionSet)
                        PaintContent(Nothing, LayerSet.KouteihyouLabels, Me.DisplaySet)
                    End If
                    PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                    MargeLayers()

                Case ControlMode.SelectionGripMidMid
                Case ControlMode.AddKouteiItem
                    If Not IsNothing(ActSelectionSet) AndAlso ActSelectionSet.Type = SelectionType.KouteiItem Then
                        ' The hit-test refreshes the mm slot for the current mouse position while
                        ' the md slot from the press stays put. The new item therefore spans from
                        ' the press slot to the current slot, in either direction.
                        MSP.KTH.KouteihyouArea.SetSelectionSet_fromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo, ActSelectionSet)
                        ' This mode matches none of MoveGrip_KouteiItem's grip cases, so that call
                        ' keeps the row span, clamps it to the staff count, and resolves the
                        ' Kondate staff. The times are then set just below.
                        MoveGrip_KouteiItem(e.Location, ActiveControlMode, ActSelectionSet)
                        Dim startTime As DateTime
                        Dim endTime As DateTime
                        If ActSelectionSet.mdStartTime < ActSelectionSet.mmStartTime Then
                            startTime = ActSelectionSet.mdStartTime
                        Else
                            startTime = ActSelectionSet.mmStartTime
                        End If
                        If ActSelectionSet.mdEndTime < ActSelectionSet.mmEndTime Then
                            endTime = ActSelectionSet.mmEndTime
                        Else
                            endTime = ActSelectionSet.mdEndTime
                        End If
                        ' The times go into the row on every move, so the item's range in the
                        ' table follows the drag live and the next MoveGrip call reads it back.
                        ActSelectionSet.DR("StartTime") = startTime
                        ActSelectionSet.DR("EndTime") = endTime
                        ActSelectionSet.Rect = MSP.KTH.KouteihyouArea.GetRectangle(ActSelectionSet.StaffRowIndex, ActSelectionSet.ConcatRowCount, startTime, endTime, MSP.KTH.HinagataInfo)
                        SetSelectionGripPoints_KouteiItem(ActSelectionSet, DisplaySet)
                        FrmMain.tsStatus_MainLabel.Text = startTime.ToShortTimeString & " - " & endTime.ToShortTimeString
                        statusUD = True
                    End If

                    PaintContent(Nothing, LayerSet.KouteihyouItems, Me.DisplaySet)
                    PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                    MargeLayers()

                Case ControlMode.SetKouteiItem

                ' Dragging out a new label sets its size to the vector from its anchor
                ' (mdCoordinatesX/Y) to the mouse, in absolute units.
                Case ControlMode.AddKouteiLabel
                    If Not IsNothing(ActSelectionSet) AndAlso ActSelectionSet.Type = SelectionType.LabelItem Then
                        Dim StartPoint As PointF
                        Dim EndPoint As PointF
                        Dim Width As Single
                        Dim Height As Single
                        EndPoint = DisplaySet.GetAbsoluteCoordinates(e.Location, DisplaySet.Offset, DisplaySet.Scale)
                        StartPoint.X = ActSelectionSet.mdCoordinatesX
                        StartPoint.Y = ActSelectionSet.mdCoordinatesY
                        Width = EndPoint.X - StartPoint.X
                        Height = EndPoint.Y - StartPoint.Y
                        ' The size changes only when both sides exceed LabelMinSize. Dragging up
                        ' or left gives negative values, which are ignored. From an anchor at
                        ' (100,50), a mouse at (130,80) gives 30x30 and is applied, while (110,60)
                        ' gives 10x10 and is ignored.
                        If Width > LabelMinSize.Width AndAlso Height > LabelMinSize.Height Then
                            ActSelectionSet.DR("LabelWidth") = Width
                            ActSelectionSet.DR("LabelHeight") = Height
                            ActSelectionSet.Rect = MSP.KTH.KouteihyouArea.GetKouteiLabelRect(ActSelectionSet.DR, MSP.KTH.HinagataInfo)
                            ReDim ArySelectionSet(0)
                            ArySelectionSet(0) = ActSelectionSet
                            SetSelectionGripPoints_KouteiLabel(ActSelectionSet, Me.DisplaySet)

                            PaintContent(Nothing, LayerSet.KouteihyouLabels, Me.DisplaySet)
                            PaintContent(Nothing, LayerSet.SelectionSet_KTH, Me.DisplaySet)
                            MargeLayers()
                        End If
                    End If
                Case ControlMode.AddKouteiKuiki
            End Select
            Select Case ActiveControlMode
                Case ControlMode.Pointer
                Case ControlMode.Move
                    DisplaySet.CurrentMouseLocation = e.Location
                    ' Panning moves only the offset and redraws the control from the existing
                    ' images. The full render waits for MouseUp.
                    DisplaySet.DragMove(e.Location)
            End Select

            ' A cheap synchronous repaint of the control. Layers repainted in this step were
            ' already merged above.
            ucKTH_DOC.Refresh()
        Else
            'イベント関連
            If ArySelectionSet.Length > 0 Then
                '選択されている
                SetSelectionGripControlMode(e.Location, DisplaySet)
            End If

            If Not (ActiveControlMode = ControlMode.SelectionGripTopLeft OrElse ActiveControlMode = ControlMode.SelectionGripTopMid OrElse ActiveControlMode = ControlMode.SelectionGripTopRight OrElse
                   ActiveControlMode = ControlMode.SelectionGripMidLeft OrElse ActiveControlMode = ControlMode.SelectionGripMidMid OrElse ActiveControlMode = ControlMode.SelectionGripMidRight OrElse
                   ActiveControlMode = ControlMode.SelectionGripBottomLeft OrElse ActiveControlMode = ControlMode.SelectionGripBottomMid OrElse ActiveControlMode = ControlMode.SelectionGripBottomRight) Then
                '元に戻す
                ActiveControlMode = LastControlMode

                ' The hover status depends on the tool the user picked. In the add-item and
                ' add-label tools, hovering over an existing item or label switches
                ' ActiveControlMode to Pointer so it can be selected, while LastControlMode keeps
                ' the add tool, and the tool comes back once the mouse leaves.
                Select Case LastControlMode
                    Case ControlMode.AddKouteiItem
                        Dim selectSet As SelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_KouteiItemFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                        If Not IsNothing(selectSet) Then
                            Dim startTime As DateTime
                            Dim endTime As DateTime
                            If selectSet.Type = SelectionType.KouteiItem Then
                                '既に工程があるところで始まったら工程追加モードは出る
                                ActiveControlMode = ControlMode.Pointer
                                If selectSet.mdStartTime < selectSet.mmStartTime Then
                                    startTime = selectSet.mdStartTime
                                Else
                                    startTime = selectSet.mmStartTime
                                End If
                                If selectSet.mdEndTime < selectSet.mmEndTime Then
                                    endTime = selectSet.mmEndTime
                                Else
                                    endTime = selectSet.mdEndTime
                                End If
                            Else
                                ' Over empty space, the status shows the slot under the mouse,
                                ' from its mm start to its md end.
                                startTime = selectSet.mmStartTime
                                endTime = selectSet.mdEndTime
                            End If
                            FrmMain.tsStatus_MainLabel.Text = startTime.ToShortTimeString() & " - " & endTime.ToShortTimeString()
                            statusUD = True
                        End If
                    Case ControlMode.AddKouteiLabel
                        Dim selectSet As SelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_KouteiLabelFromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                        If Not IsNothing(selectSet) Then
                            Dim startTime As DateTime
                            Dim endTime As DateTime
                            If selectSet.Type = SelectionType.LabelItem Then
                                ActiveControlMode = ControlMode.Pointer
                                If selectSet.mdStartTime < selectSet.mmStartTime Then
                                    startTime = selectSet.mdStartTime
                                Else
                                    startTime = selectSet.mmStartTime
                                End If
                                If selectSet.mdEndTime < selectSet.mmEndTime Then
                                    endTime = selectSet.mmEndTime
                                Else
                                    endTime = selectSet.mdEndTime
                                End If
                            Else
                                startTime = selectSet.mmStartTime
                                endTime = selectSet.mdEndTime
                            End If
                            FrmMain.tsStatus_MainLabel.Text = startTime.ToShortTimeString() & " - " & endTime.ToShortTimeString()
                            statusUD = True
                        End If
                    Case Else
                        Dim selectSet As SelectionSet = MSP.KTH.KouteihyouArea.GetSelectionSet_fromLocation(e.Location, DisplaySet, MSP.KTH.HinagataInfo)

                        ' Over a time cell the status shows that cell's range. Over items,
                        ' capacity, staff definitions and staff rows it is left as it was.
                        ' Anywhere else the range comes from GetTimeRange, or the status is
                        ' cleared when that does not return exactly two times.
                        Select Case selectSet.Type
                            Case SelectionType.Time
                                Dim startTime As DateTime = selectSet.mmStartTime
                                Dim endTime As DateTime = selectSet.mdEndTime
                                FrmMain.tsStatus_MainLabel.Text = startTime.ToShortTimeString() & " - " & endTime.ToShortTimeString()
                            Case SelectionType.KouteiItem
                            Case SelectionType.CapacityDefine
                            Case SelectionType.StaffDefine
                            Case SelectionType.StaffRow
                            Case Else
                                Dim timeRange As DateTime() = MSP.KTH.KouteihyouArea.GetTimeRange(e.Location, DisplaySet, MSP.KTH.HinagataInfo)
                                If (timeRange.Length = 2) Then
                                    Dim startTime As DateTime = timeRange(0)
                                    Dim endTime As DateTime = timeRange(1)
                                    FrmMain.tsStatus_MainLabel.Text = startTime.ToShortTimeString() & " - " & endTime.ToShortTimeString()
                                Else
                                    FrmMain.tsStatus_MainLabel.Text = ""
                                End If
                        End Select

                        statusUD = True

                End Select
                ' The cursor is set from the mode just restored, so leaving a grip switches the
                ' cursor back.
                SetCursor(StartUp.ucKTH_DOC)
            End If
        End If
        ' The status strip is refreshed at once because the text changes many times a second while
        ' the mouse moves.
        If statusUD Then FrmMain.StatusStrip1.Refresh()
    End Sub
    ''' <summary>
    ''' A pointer or move gesture ends with a full background render, and a panned view gets its
    ''' final offset from the release point. The history entry for the gesture is written here even
    ''' if the release is not a left click.
    ''' </summary>
    Public Sub MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ucKTH_DOC As ucKouteihyou_Document = CType(sender, ucKouteihyou_Document)
        If IsMouseDown AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            Select Case ActiveControlMode
                Case ControlMode.Pointer
                    RefreshKouteihyou()
                Case ControlMode.Move
                    DisplaySet.DragMove(e.Location)
                    RefreshKouteihyou()

            End Select
            IsMouseDown = False
        End If
        If IsAddHistory Then
            MSP.HST.AddHistory(SystemMode.KTH)
            IsAddHistory = False
        End If
    End Sub
    ''' <summary>
    ''' Ctrl+wheel zooms around the cursor, Shift+wheel scrolls horizontally, and the plain wheel
    ''' scrolls vertically. One notch (Delta 120) is one step, so Delta -240 is -2. The control is
    ''' redrawn at once only when wheel events arrive faster than MouseWheelUpdateMillSecond.
    ''' </summary>
    Public Sub MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ucKTH_DOC As ucKouteihyou_Document = CType(sender, ucKouteihyou_Document)

        ' Milliseconds since LastMouseWheelDate: Ticks count 100-nanosecond units, so 2,500,000
        ' ticks divided by 10000 gives 250 ms.
        Dim keepTickValue As Long = CLng((Now.Ticks - DisplaySet.LastMouseWheelDate.Ticks) / 10000.0)

        If keepTickValue > DisplaySet.MouseWheelInitializeMillSecond Then
            DisplaySet.MouseWheelValue = 0
        Else
            ' Each term is the sign of a value (+1 or -1), so the sum is 0 when the wheel turns
            ' against the stored value. For example, Delta -120 after a stored 2 gives -1 + 1 = 0.
            If e.Delta / 120.0 / Math.Abs(e.Delta / 120.0) + DisplaySet.MouseWheelValue / Math.Abs(DisplaySet.MouseWheelValue) = 0 Then
                DisplaySet.MouseWheelValue = 0
            End If
        End If

        If Control.ModifierKeys = Keys.Control Then
            DisplaySet.MouseWheelValue = CInt(e.Delta / 120.0)
            DisplaySet.Zoom(DisplaySet.MouseWheelValue, e.Location)
        Else
            DisplaySet.MouseWheelValue = CInt(e.Delta / 120.0)
            DisplaySet.WheelMove(DisplaySet.MouseWheelValue, Control.ModifierKeys = Keys.Shift)
        End If
        ' The mouse point is converted to absolute coordinates after the zoom or scroll, so the
        ' tracked coordinates match the new view. With Offset.X 100, Scale 2 and e.X 300, the
        ' absolute X is (300 - 100) / 2 = 100.
        Dim sclward As Single = 1.0F / DisplaySet.Scale
        '動かし量分のマウス座標ポイントを取得
        Dim absLocation As PointF = New PointF((e.X - DisplaySet.Offset.X) * sclward, (e.Y - DisplaySet.Offset.Y) * sclward)
        '表示変換無しマウス相対座標プロパティー
        DisplaySet.LastMouseMoveLocation = e.Location
        DisplaySet.LastMouseMoveCoordinates = absLocation
        DisplaySet.CurrentMouseLocation = e.Location
        DisplaySet.CurrentMouseCoordinates = absLocation


        ' Fast wheel turns redraw only the control. LastMouseWheelDate moves on only when the gap
        ' reaches the update threshold, so a steady run of fast turns keeps measuring from the
        ' same start.
        If keepTickValue < DisplaySet.MouseWheelUpdateMillSecond Then
            ucKTH_DOC.Refresh()
        Else
            DisplaySet.LastMouseWheelDate = Now
        End If

        ' Turns on timUpdate of the document control after every wheel event.
        MSP.ucKTH_DOC.timUpdate.Enabled = True
    End Sub

    ''' <summary>
    ''' Sets the eight grips from the label's rectangle: corners and edge midpoints in absolute
    ''' coordinates. It must run whenever the selection's rectangle changes, or hover grip detection
    ''' tests stale positions.
    ''' </summary>
    Public Sub SetSelectionGripPoints_KouteiLabel(ByVal SelectionSet As SelectionSet, ByVal DisplaySet As DisplaySet)
        SelectGripPoints.TopLeft = New PointF(SelectionSet.Rect.X, SelectionSet.Rect.Y)
        SelectGripPoints.TopMid = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width / 2, SelectionSet.Rect.Y)
        SelectGripPoints.TopRight = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width, SelectionSet.Rect.Y)
        SelectGripPoints.MidLeft = New PointF(SelectionSet.Rect.X, SelectionSet.Rect.Y + SelectionSet.Rect.Height / 2)
        SelectGripPoints.MidRight = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width, SelectionSet.Rect.Y + SelectionSet.Rect.Height / 2)
        SelectGripPoints.BottomLeft = New PointF(SelectionSet.Rect.X, SelectionSet.Rect.Y + SelectionSet.Rect.Height)
        SelectGripPoints.BottomMid = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width / 2, SelectionSet.Rect.Y + SelectionSet.Rect.Height)
        SelectGripPoints.BottomRight = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width, SelectionSet.Rect.Y + SelectionSet.Rect.Height)
    End Sub
    ''' <summary>
    ''' Does the same as the label version, for a process item's rectangle.
    ''' </summary>
    Public Sub SetSelectionGripPoints_KouteiItem(ByVal SelectionSet As SelectionSet, ByVal DisplaySet As DisplaySet)
        SelectGripPoints.TopLeft = New PointF(SelectionSet.Rect.X, SelectionSet.Rect.Y)
        SelectGripPoints.TopMid = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width / 2, SelectionSet.Rect.Y)
        SelectGripPoints.TopRight = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width, SelectionSet.Rect.Y)
        SelectGripPoints.MidLeft = New PointF(SelectionSet.Rect.X, SelectionSet.Rect.Y + SelectionSet.Rect.Height / 2)
        SelectGripPoints.MidRight = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width, SelectionSet.Rect.Y + SelectionSet.Rect.Height / 2)
        SelectGripPoints.BottomLeft = New PointF(SelectionSet.Rect.X, SelectionSet.Rect.Y + SelectionSet.Rect.Height)
        SelectGripPoints.BottomMid = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width / 2, SelectionSet.Rect.Y + SelectionSet.Rect.Height)
        SelectGripPoints.BottomRight = New PointF(SelectionSet.Rect.X + SelectionSet.Rect.Width, SelectionSet.Rect.Y + SelectionSet.Rect.Height)
    End Sub
    ''' <summary>
    ''' Converts the mouse to absolute coordinates and picks the first grip within GripRange,
    ''' testing in the order top-left, top-mid, top-right, mid-left, mid-right, bottom-left,
    ''' bottom-mid, bottom-right. On a very small rectangle, where grips overlap, the earlier one in
    ''' this order wins. Away from every grip the mode falls back to LastControlMode.
    ''' </summary>
    Public Sub SetSelectionGripControlMode(ByVal Location As PointF, ByVal DisplaySet As DisplaySet)
        Dim cd As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)
        If Math.Sqrt((SelectGripPoints.TopLeft.X - cd.X) ^ 2 + (SelectGripPoints.TopLeft.Y - cd.Y) ^ 2) <= GripRange Then
            ActiveControlMode = ControlMode.SelectionGripTopLeft
        ElseIf Math.Sqrt((SelectGripPoints.TopMid.X - cd.X) ^ 2 + (SelectGripPoints.TopMid.Y - cd.Y) ^ 2) <= GripRange Then
            ActiveControlMode = ControlMode.SelectionGripTopMid
        ElseIf Math.Sqrt((SelectGripPoints.TopRight.X - cd.X) ^ 2 + (SelectGripPoints.TopRight.Y - cd.Y) ^ 2) <= GripRange Then
            ActiveControlMode = ControlMode.SelectionGripTopRight
        ElseIf Math.Sqrt((SelectGripPoints.MidLeft.X - cd.X) ^ 2 + (SelectGripPoints.MidLeft.Y - cd.Y) ^ 2) <= GripRange Then
            ActiveControlMode = ControlMode.SelectionGripMidLeft
        ElseIf Math.Sqrt((SelectGripPoints.MidRight.X - cd.X) ^ 2 + (SelectGripPoints.MidRight.Y - cd.Y) ^ 2) <= GripRange Then
            ActiveControlMode = ControlMode.SelectionGripMidRight
        ElseIf Math.Sqrt((SelectGripPoints.BottomLeft.X - cd.X) ^ 2 + (SelectGripPoints.BottomLeft.Y - cd.Y) ^ 2) <= GripRange Then
            ActiveControlMode = ControlMode.SelectionGripBottomLeft
        ElseIf Math.Sqrt((SelectGripPoints.BottomMid.X - cd.X) ^ 2 + (SelectGripPoints.BottomMid.Y - cd.Y) ^ 2) <= GripRange Then
            ActiveControlMode = ControlMode.SelectionGripBottomMid
        ElseIf Math.Sqrt((SelectGripPoints.BottomRight.X - cd.X) ^ 2 + (SelectGripPoints.BottomRight.Y - cd.Y) ^ 2) <= GripRange Then
            ActiveControlMode = ControlMode.SelectionGripBottomRight
        Else
            ActiveControlMode = LastControlMode
        End If
        SetCursor(MSP.ucKTH_DOC)
    End Sub
    ''' <summary>
    ''' Moves only the two middle grips: MidLeft goes to cd.X, and MidRight keeps its horizontal
    ''' distance from it, with both on the midpoint height. From MidLeft (10,20) and MidRight
    ''' (50,20) with cd (100,40), they become (100,40) and (140,40).
    ''' </summary>
    Public Sub SetSelectionGripLocation(ByVal cd As PointF, ByVal ArySelectSet() As SelectionSet, ByVal DisplaySet As DisplaySet)
        Dim midRX As Single = cd.X
        Dim midRY As Single = cd.Y
        Dim tpRX As Single = cd.X + SelectGripPoints.MidRight.X - SelectGripPoints.MidLeft.X
        Dim tpRY As Single = cd.Y + SelectGripPoints.MidRight.Y - SelectGripPoints.MidLeft.Y
        Dim tpMX As Single = (midRX + tpRX) / 2
        Dim tpMY As Single = (midRY + tpRY) / 2
        SelectGripPoints.MidLeft = New PointF(midRX, tpMY)
        SelectGripPoints.MidRight = New PointF(tpRX, tpMY)
    End Sub
    ''' <summary>
    ''' Resizes a process item from the mouse. Top grips move its first staff row, bottom grips set
    ''' its last row, and side and corner grips combine the md anchor slot with the mm mouse slot
    ''' for the time range. The result is clamped to the staff rows and the display time range, then
    ''' written to both the row and the selection.
    ''' </summary>
    Public Sub MoveGrip_KouteiItem(ByVal Location As PointF, ByVal ControlMode As ControlMode, ByRef SelectionSet As SelectionSet)
        Dim cd As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)
        Dim HinagataInfo As MSP_HinagataInfo = MSP.KTH.HinagataInfo
        Dim KouteihyouArea As MSP_KouteihyouArea = MSP.KTH.KouteihyouArea
        ' The mm slot is the display interval that starts at the mouse's time. With a 15-minute
        ' interval and a mouse in the 11:00 slot, it is 11:00-11:15.
        SelectionSet.mmStartTime = KouteihyouArea.GetTime(cd, HinagataInfo, True)
        SelectionSet.mmEndTime = SelectionSet.mmStartTime.AddMinutes(HinagataInfo.TimeDisplayInterval)
        Dim orgTopIndex As Integer = CInt(SelectionSet.DR("StaffRowIndex"))
        Dim newTopIndex As Integer = CInt(SelectionSet.DR("StaffRowIndex"))
        ' The row under the mouse comes from the screen location, while the time came from the
        ' absolute point above.
        Dim curIndex As Integer = KouteihyouArea.GetStaffRowIndex(Location, Me.DisplaySet)
        Dim rowcount As Integer = CInt(SelectionSet.DR("ConcatRowCount"))
        ' Number of staff rows, the bound for the row clamping below.
        Dim staffCount As Integer = KouteihyouArea.GetKouteihyouStaffCount(HinagataInfo.DT_KondateStaffs)

        Select Case ControlMode
            ' A top grip moves the first row and keeps the last row fixed. It accepts rows from 0
            ' to the current last row and within the staff count. For an item at row 3 spanning 2
            ' rows, dragging to row 1 gives top 1 and span 4, and dragging to row 4 gives top 4
            ' and span 1.
            Case ControlMode.SelectionGripTopLeft, ControlMode.SelectionGripTopMid, ControlMode.SelectionGripTopRight
                '上段でなんとかする(工程項目を追加する時と同じことをやる)
                If curIndex >= 0 AndAlso curIndex <= newTopIndex + rowcount - 1 AndAlso curIndex <= staffCount - 1 Then
                    If curIndex <= newTopIndex Then
                        rowcount += newTopIndex - curIndex
                        newTopIndex = curIndex
                    Else
                        rowcount -= (curIndex - newTopIndex)
                        newTopIndex = curIndex
                    End If
                End If
            ' A bottom grip keeps the top row and sets the span to reach the mouse row: top 3
            ' dragged to row 6 gives span 4. Rows above the top are ignored.
            Case ControlMode.SelectionGripBottomLeft, ControlMode.SelectionGripBottomMid, ControlMode.SelectionGripBottomRight
                If curIndex >= 0 AndAlso curIndex >= newTopIndex AndAlso curIndex <= staffCount - 1 Then
                    If newTopIndex <= curIndex Then
                        rowcount = curIndex - newTopIndex + 1
                        newTopIndex = newTopIndex
                    Else
                        rowcount = newTopIndex - curIndex + 1
                        newTopIndex = curIndex
                    End If
                End If
        End Select
        ' The span is at least one row and cannot run past the last staff row. With 5 staff rows
        ' and top 3, a span of 4 is cut to 2.
        If rowcount <= 0 Then rowcount = 1
        If staffCount <= newTopIndex + rowcount Then rowcount = staffCount - newTopIndex
        Dim StartTime As DateTime = CDate(SelectionSet.DR("StartTime"))
        Dim EndTime As DateTime = CDate(SelectionSet.DR("EndTime"))
        ' Only grips with a horizontal part change times. TopMid and BottomMid keep the row's
        ' existing start and end.
        Select Case ControlMode
            Case ControlMode.SelectionGripTopLeft, ControlMode.SelectionGripTopRight, ControlMode.SelectionGripMidLeft,
                    ControlMode.SelectionGripMidRight, ControlMode.SelectionGripBottomLeft, ControlMode.SelectionGripBottomRight
                If SelectionSet.mdStartTime < SelectionSet.mmStartTime Then
                    StartTime = ActSelectionSet.mdStartTime
                Else
                    StartTime = ActSelectionSet.mmStartTime
                End If
                If SelectionSet.mdEndTime < SelectionSet.mmEndTime Then
                    EndTime = ActSelectionSet.mmEndTime
                Else
                    EndTime = ActSelectionSet.mdEndTime
                End If
        End Select

        ' The item is kept inside the displayed day: the start lies between the display start and
        ' one interval before the display end, and the end lies between one interval after the
        ' display start and the display end.
        Dim BoundaryStartTime As DateTime = KouteihyouArea.GetDisplayStartTime(HinagataInfo)
        Dim BoundaryEndTime As DateTime = KouteihyouArea.GetDisplayEndTime(HinagataInfo)
        If StartTime < BoundaryStartTime Then StartTime = BoundaryStartTime
        If StartTime > BoundaryEndTime.AddMinutes(-HinagataInfo.TimeDisplayInterval) Then StartTime = BoundaryEndTime.AddMinutes(-HinagataInfo.TimeDisplayInterval)
        If EndTime < BoundaryStartTime.AddMinutes(HinagataInfo.TimeDisplayInterval) Then EndTime = BoundaryStartTime.AddMinutes(HinagataInfo.TimeDisplayInterval)
        If EndTime > BoundaryEndTime Then EndTime = BoundaryEndTime
        Dim KondateStaff As Object()
        ' The Kondate staff is resolved from the new top row. A row with no match stores an empty
        ' KondateID and StaffSubIndex -1.
        KondateStaff = HinagataInfo.GetKondateStaffSubIndex_fromStaffRowIndex(newTopIndex)
        Dim KondateID As String = ""
        Dim StaffSubIndex As Integer = -1
        If Not IsNothing(KondateStaff) Then
            KondateID = CStr(KondateStaff(0))
            StaffSubIndex = CInt(KondateStaff(1))
        End If
        SelectionSet.DR("KondateID") = KondateID
        SelectionSet.DR("StaffSubIndex") = StaffSubIndex


        ' Row and selection are both updated, because later hit-tests and the status read the row,
        ' while MouseMove reads StaffRowIndex and ConcatRowCount from the selection.
        SelectionSet.DR("StaffRowIndex") = newTopIndex
        SelectionSet.DR("ConcatRowCount") = rowcount
        SelectionSet.DR("StartTime") = StartTime
        SelectionSet.DR("EndTime") = EndTime

        SelectionSet.KondateID = KondateID
        SelectionSet.StaffSubIndex = StaffSubIndex
        SelectionSet.StaffRowIndex = newTopIndex
        SelectionSet.ConcatRowCount = rowcount
        ' The rectangle and grips are rebuilt from the final clamped values, so hovering after the
        ' drag finds the grips at the item's new edges.
        SelectionSet.Rect = MSP.KTH.KouteihyouArea.GetRectangle(newTopIndex, rowcount, StartTime, EndTime, HinagataInfo)
        ReDim ArySelectionSet(0)
        ArySelectionSet(0) = SelectionSet
        SetSelectionGripPoints_KouteiItem(SelectionSet, Me.DisplaySet)
    End Sub
    ''' <summary>
    ''' Stores the mouse position in absolute coordinates as the baseline for the right and bottom
    ''' grip deltas in MoveGrip_LabelItem.
    ''' </summary>
    Public Sub SetMouseDownCoordinates_LabelGripPoint(ByVal Location As PointF, ByRef SelectionSet As SelectionSet)
        Dim AbsCoordinates As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)
        SelectionSet.mdCoordinatesX = AbsCoordinates.X
        SelectionSet.mdCoordinatesY = AbsCoordinates.Y
    End Sub
    ''' <summary>
    ''' Resizes a label from the mouse. Top and left grips move the anchor (row, row-relative Y,
    ''' time) to the mouse and grow the size by as much as the anchor moved. Right and bottom grips
    ''' keep the anchor and add the mouse movement since the last call, then reset the baseline.
    ''' </summary>
    Public Sub MoveGrip_LabelItem(ByVal Location As PointF, ByVal ControlMode As ControlMode, ByRef SelectionSet As SelectionSet)
        Dim orgAbsCoordinates As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale) 'マウスのオリジナル絶対座標
        Dim newAbsCoordinates As PointF
        Dim HinagataInfo As MSP_HinagataInfo = MSP.KTH.HinagataInfo
        Dim KouteihyouArea As MSP_KouteihyouArea = MSP.KTH.KouteihyouArea
        Dim orgStaffRowIndex As Integer = CInt(SelectionSet.DR("StaffRowIndex")) '元の座標に対しているスタッフ行の位置
        Dim orgCoordinatesTime As DateTime = CDate(SelectionSet.DR("CoordinatesTime")) 'ラベル座標
        Dim orgCoordinatesRateY As Single = CSng(SelectionSet.DR("CoordinatesRateY")) '現在行に対するY座標の割合
        ' Absolute position of the label's current anchor, rebuilt from its stored row, time and Y
        ' ratio. The top and left cases compare it with the mouse.
        newAbsCoordinates = KouteihyouArea.GetCoordinates_FromTimeAndRateY(orgStaffRowIndex, orgCoordinatesTime, orgCoordinatesRateY, HinagataInfo)
        '元座標時間、座標レートからマウスオリジナル座標に合わせるとどのくらいのX座標にラベルを座らせれば良いのかをここで計算している
        Dim orgLabelWidth As Single = CSng(SelectionSet.DR("LabelWidth")) 'ラベルの幅
        Dim orgLabelHeight As Single = CSng(SelectionSet.DR("LabelHeight")) 'ラベルの高さ
        Dim newLabelWidth As Single = orgLabelWidth
        Dim newLabelHeight As Single = orgLabelHeight
        Dim newStaffRowIndex As Integer = orgStaffRowIndex
        Dim newCoordinatesTime As DateTime = orgCoordinatesTime
        Dim newCoordinatesRateY As Single = orgCoordinatesRateY
        Dim StaffAreaY As Single
        Dim StaffAreaH As Single = MSP_KouteihyouArea.DefaultRowHeight
        ' Vertical handling. A top grip re-anchors the label on the row under the mouse and grows
        ' the height by the distance the top moved up: an anchor at Y 100 with the mouse at Y 90
        ' adds 10. A bottom grip adds the mouse's vertical movement since the last call.
        Select Case ControlMode
            Case ControlMode.SelectionGripTopLeft, ControlMode.SelectionGripTopMid, ControlMode.SelectionGripTopRight
                newStaffRowIndex = KouteihyouArea.GetStaffRowIndex(Location, Me.DisplaySet)
                StaffAreaY = KouteihyouArea.Kouteihyou_Y + MSP_KouteihyouArea.DefaultRowHeight * newStaffRowIndex
                newCoordinatesRateY = KouteihyouArea.GetCoordinatesRateY(orgAbsCoordinates.Y, StaffAreaY, StaffAreaH)
                newLabelHeight += newAbsCoordinates.Y - orgAbsCoordinates.Y
            Case ControlMode.SelectionGripBottomLeft, ControlMode.SelectionGripBottomMid, ControlMode.SelectionGripBottomRight
                newLabelHeight += orgAbsCoordinates.Y - SelectionSet.mdCoordinatesY
        End Select
        ' Horizontal handling. A left grip moves the anchor time to the mouse and grows the width
        ' by the distance moved left. A right grip adds the mouse's horizontal movement since the
        ' last call.
        Select Case ControlMode
            Case ControlMode.SelectionGripTopLeft, ControlMode.SelectionGripMidLeft, ControlMode.SelectionGripBottomLeft
                newCoordinatesTime = KouteihyouArea.GetTime(orgAbsCoordinates, HinagataInfo, False)
                newLabelWidth += newAbsCoordinates.X - orgAbsCoordinates.X
            Case ControlMode.SelectionGripTopRight, ControlMode.SelectionGripMidRight, ControlMode.SelectionGripBottomRight
                ' The right-grip delta is incremental: with mdCoordinatesX at 200 and the mouse at
                ' 215 the width grows by 15, and the baseline then becomes 215, so a move to 220
                ' adds 5.
                newLabelWidth += orgAbsCoordinates.X - CSng(SelectionSet.mdCoordinatesX)
        End Select
        Dim KondateStaff As Object()
        ' The Kondate staff is resolved from the possibly new row. A row with no match stores an
        ' empty KondateID and StaffSubIndex -1.
        KondateStaff = HinagataInfo.GetKondateStaffSubIndex_fromStaffRowIndex(newStaffRowIndex)
        Dim KondateID As String = ""
        Dim StaffSubIndex As Integer = -1
        If Not IsNothing(KondateStaff) Then
            KondateID = CStr(KondateStaff(0))
            StaffSubIndex = CInt(KondateStaff(1))
        End If
        SelectionSet.DR("KondateID") = KondateID
        SelectionSet.DR("StaffSubIndex") = StaffSubIndex
        SelectionSet.DR("StaffRowIndex") = newStaffRowIndex
        SelectionSet.DR("CoordinatesTime") = newCoordinatesTime
        SelectionSet.DR("CoordinatesRateY") = newCoordinatesRateY
        SelectionSet.DR("LabelWidth") = newLabelWidth
        SelectionSet.DR("LabelHeight") = newLabelHeight
        Dim zXY As PointF = KouteihyouArea.GetCoordinates_FromTimeAndRateY(newStaffRowIndex, newCoordinatesTime, newCoordinatesRateY, HinagataInfo)
        ' The rectangle is rebuilt from the updated row values, and the label becomes the only
        ' selection with fresh grips.
        SelectionSet.Rect = MSP.KTH.KouteihyouArea.GetKouteiLabelRect(SelectionSet.DR, HinagataInfo)
        ReDim ArySelectionSet(0)
        ArySelectionSet(0) = SelectionSet

        SetSelectionGripPoints_KouteiLabel(SelectionSet, Me.DisplaySet)
        ' Resetting the baseline to the current mouse is what makes the right and bottom deltas
        ' incremental, so they must run after the size above has been computed.
        SelectionSet.mdCoordinatesX = orgAbsCoordinates.X 'マウスの座標Xを記録してマウスの動きに対する相対値を保持しておく
        SelectionSet.mdCoordinatesY = orgAbsCoordinates.Y 'マウスの座標Yを記録してマウスの動きに対する相対値を保持しておく
    End Sub

    ''' <summary>
    ''' Starts a full background render of all content layers. Nothing happens while the main window
    ''' is closing or before HinagataInfo exists.
    ''' </summary>
    Public Sub RefreshKouteihyou()
        If Not MSP.IsCloseMainWindow _
            AndAlso Not IsNothing(MSP.KTH.HinagataInfo) Then
            ' RunWorkerAsync cannot start while a run is in progress. A busy worker is cancelled
            ' instead, and its completion handler sees Cancelled and calls this method again,
            ' which then renders with the latest view.
            If bgwPaint.IsBusy = True Then
                bgwPaint.CancelAsync()
                ' Lets queued events run, including the cancelled run's completion if it is ready.
                Application.DoEvents()
            Else
                ' The area layout is recalculated from the current staff table before each render,
                ' so added or removed staff rows are picked up.
                MSP.KTH.KouteihyouArea.SetArea(MSP.KTH.HinagataInfo.DT_KondateStaffs)
                ' The render is tied to this snapshot. Panning and zooming during the run change
                ' Offset and Scale but not the Image* values the layers and MargeLayers use.
                DisplaySet.ImageOffset = DisplaySet.Offset
                DisplaySet.ImageScale = DisplaySet.Scale
                DisplaySet.ImageSize = DisplaySet.Size
                bgwPaint.RunWorkerAsync(DisplaySet)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Repaints each content layer on the worker thread with the snapshot DisplaySet. A
    ''' cancellation requested during the run is reported through e.Cancel so the completion handler
    ''' can restart.
    ''' </summary>
    Private Sub bgwPaint_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim bw As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        Dim DisplaySet As DisplaySet = DirectCast(e.Argument, DisplaySet)
        Dim width As Integer
        Dim height As Integer
        ' A zero-sized view ends the run without rendering and without cancelling, so completion
        ' goes on to MargeLayers, which also stops on a zero size.
        If DisplaySet.ImageSize.Width = 0 OrElse DisplaySet.ImageSize.Height = 0 Then Exit Sub
        If DisplaySet.ImageSize.Width = 0 OrElse DisplaySet.ImageSize.Height = 0 Then Exit Sub
        width = DisplaySet.ImageSize.Width
        height = DisplaySet.ImageSize.Height
        Dim BlankImage As Bitmap = Nothing
        Dim BlankGraphics As Graphics = Nothing
        Try

            'イメージオブジェクトの用意
            BlankImage = New Bitmap(width, height)
            BlankGraphics = Graphics.FromImage(BlankImage)
            BlankGraphics.Clear(Color.White)
            BlankGraphics.TranslateTransform(DisplaySet.ImageOffset.X, DisplaySet.ImageOffset.Y)
            BlankGraphics.ScaleTransform(DisplaySet.ImageScale, DisplaySet.ImageScale)

            ' A cancel requested before layer painting is reported even though the loop still
            ' runs. PaintContent skips each layer once CancellationPending is set.
            If bw.CancellationPending Then
                '中断されたときは、中断されたことを知らせる
                e.Cancel = True
            Else
                e.Cancel = False
            End If

            ' Layers are painted under LayerLock one at a time, so UI-thread PaintContent calls
            ' and MargeLayers can interleave between layers but never within one.
            For Each LayerItem In LayerSet.GetArrayContentItems()
                PaintContent(bw, LayerItem, DisplaySet)
            Next
            ' Checked again so a cancel that arrives during the loop also leads to a restart
            ' rather than a merge of partly skipped layers.
            If bw.CancellationPending Then e.Cancel = True

        Catch ex As Exception
            ' Any failure while rendering is passed on as the run's error. RunWorkerCompleted then
            ' neither merges partial layers nor starts a new render.
            System.GC.Collect()

            Throw

        Finally
            If Not IsNothing(BlankImage) Then
                BlankImage.Dispose()
                BlankImage = Nothing
            End If
            If Not IsNothing(BlankGraphics) Then
                BlankGraphics.Dispose()
                BlankGraphics = Nothing
            End If
        End Try

    End Sub
    Private Sub bgwPaint_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
    End Sub
    ''' <summary>
    ''' The render worker's completion: either nothing happens, the render restarts, or the finished
    ''' layers are merged, depending on how the run ended.
    ''' </summary>
    Private Sub bgwPaint_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' A cancelled run starts over. Only a run that finished is merged into the screen image.
        If Not IsNothing(e.Error) Then
            ' A failed run is left as it is, so a fault that repeats does not render forever.
        ElseIf e.Cancelled Then
            RefreshKouteihyou()
        Else
            MargeLayers()
        End If
    End Sub

    ''' <summary>
    ''' Builds IMG at the current control size, records which absolute area the layer images cover,
    ''' and draws the content layers with the legend added last so it sits on top. It then refreshes
    ''' the document control to show the result.
    ''' </summary>
    Public Sub MargeLayers()
        If Not IsNothing(Me.DisplaySet) Then
            ' A zero-sized control skips the merge and keeps the previous IMG.
            If Me.DisplaySet.Size.Width = 0 OrElse Me.DisplaySet.Size.Height = 0 Then Exit Sub
            'イメージ作成
            If Not IsNothing(IMG) Then
                IMG.Dispose()
                IMG = Nothing
            End If

            ' The bitmap uses the live control size, while the layer images use the size snapshot
            ' of the last render, so they can differ after a resize until the next render
            ' finishes.
            IMG = New Bitmap(Me.DisplaySet.Size.Width, Me.DisplaySet.Size.Height)
            Dim gr As Graphics = Graphics.FromImage(IMG)
            ' The two corners of the rendered image are converted with the snapshot offset and
            ' scale, giving the absolute rectangle the current layer images cover.
            Dim C1 As PointF = DisplaySet.GetAbsoluteCoordinates(New Point(0, 0), DisplaySet.ImageOffset, DisplaySet.ImageScale)
            Dim C2 As PointF = DisplaySet.GetAbsoluteCoordinates(New Point(DisplaySet.ImageSize.Width, DisplaySet.ImageSize.Height), DisplaySet.ImageOffset, DisplaySet.ImageScale)
            ImgCoordinatesRect = New RectangleF(C1.X, C1.Y, C2.X - C1.X, C2.Y - C1.Y)
            Dim ArrayContentItem As LayerItemBase() = LayerSet.GetArrayContentItems()
            ' The array grows by one slot so the legend can be merged after every content layer,
            ' on top.
            ReDim Preserve ArrayContentItem(ArrayContentItem.Length)
            '凡例を一番上にする
            ArrayContentItem(ArrayContentItem.Length - 1) = LayerSet.Legend
            ' The lock keeps a background layer repaint from replacing a layer image while it is
            ' being merged.
            SyncLock LayerLock
                LayerSet.MargeImage(gr, ArrayContentItem)
            End SyncLock

            gr.Dispose()
            gr = Nothing
            IsPainting = False
            StartUp.ucKTH_DOC.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Draws a prepared image set at its own location and does nothing when it has no image.
    ''' </summary>
    Public Sub Paint(ByVal gr As Graphics, ByVal ImgSet As clsImageSet)
        If Not IsNothing(ImgSet.IMG) = True Then
            gr.DrawImage(ImgSet.IMG, ImgSet.Location)
        End If
    End Sub
    Public Sub Paint(ByVal gr As Graphics, ByVal IMG As Bitmap, ByVal dstRect As Rectangle)

    End Sub
    ''' <summary>
    ''' Repaints one layer into a new image of the snapshot size with the view transform applied. A
    ''' null worker means a synchronous call from the UI thread. A worker whose cancellation is
    ''' pending makes the call a no-op, leaving the layer's previous image in place.
    ''' </summary>
    Public Sub PaintContent(ByVal bgw As BackgroundWorker, ByRef Ly As LayerItemBase, ByVal DisplaySet As DisplaySet)
        If IsNothing(bgw) OrElse bgw.CancellationPending = False Then
            SyncLock LayerLock
                ' The new image uses ImageSize, the last render's snapshot, so a layer repainted
                ' on the UI thread still lines up with the others in MargeLayers.
                Ly.NewImage(DisplaySet.ImageSize.Width, DisplaySet.ImageSize.Height)
                Dim gr As Graphics = Ly.GetGraphics
                Ly.SetTransform(gr, DisplaySet)
                Ly.Paint(bgw, gr, DisplaySet)
                Ly.DisposeGraphics(gr)
            End SyncLock
        End If
    End Sub
    ''' <summary>
    ''' Shared by PaintContent and MargeLayers on the worker and UI threads. It serialises access to
    ''' the layer images.
    ''' </summary>
    Private ReadOnly LayerLock As New Object
    ''' <summary>
    ''' Places the last rendered image in the current view. It is scaled by the ratio of the current
    ''' scale to the scale it was drawn at and shifted by the current offset. With Scale 2,
    ''' LastImageScale 1, Offset (50,30), LastImageOffset (10,10) and a last size of 800x600, the
    ''' result is (30,10) with size 1600x1200.
    ''' </summary>
    Public Function GetPaintDisplayImageRect() As Rectangle
        Dim sclRnk As Single = DisplaySet.Scale / DisplaySet.LastImageScale
        Dim Rect As Rectangle
        Rect.X = CInt(Me.DisplaySet.Offset.X - DisplaySet.LastImageOffset.X * sclRnk)
        Rect.Y = CInt(Me.DisplaySet.Offset.Y - DisplaySet.LastImageOffset.Y * sclRnk)
        Rect.Width = CInt(DisplaySet.LastImageSize.Width * sclRnk)
        Rect.Height = CInt(DisplaySet.LastImageSize.Height * sclRnk)
        Return Rect
    End Function
    ''' <summary>
    ''' Applies the live view transform to gr. The transform stays on gr for the caller, and pointer
    ''' mode adds no drawing.
    ''' </summary>
    Public Sub Paint_CurrentAction(ByVal gr As Graphics)
        gr.TranslateTransform(Me.DisplaySet.Offset.X, DisplaySet.Offset.Y)
        gr.ScaleTransform(DisplaySet.Scale, DisplaySet.Scale)

        Select Case ActiveControlMode
            Case ControlMode.Pointer

        End Select
    End Sub
    ''' <summary>
    ''' Renders the print layers synchronously with the given view, merges them at that view's image
    ''' size, and draws the result scaled to fit ResultRect without distortion. The layer images are
    ''' disposed afterwards so they do not hold memory after printing.
    ''' </summary>
    Public Sub PrintPaint(ByVal gr As Graphics, ByVal LayerSet As LayerSetItem_Kouteihyou, ByVal DisplaySet As DisplaySet, ByVal ResultRect As Rectangle, ByVal imgResolution As Single)
        Dim ArrayLayerItem As LayerItemBase()
        ArrayLayerItem = LayerSet.GetArrayContentItems_forPrint()
        For Each LayerItem In ArrayLayerItem
            PaintContent(Nothing, LayerItem, DisplaySet)
        Next
        Dim imgWidth As Integer = DisplaySet.ImageSize.Width
        Dim imgHeight As Integer = DisplaySet.ImageSize.Height
        Dim MargeImage As Bitmap = LayerSet.GetMargeImage(ArrayLayerItem, imgWidth, imgHeight)
        If Not IsNothing(MargeImage) Then
            Dim scale As Single
            ' The smaller ratio wins so the whole image fits. A 1000x500 target for an 800x600
            ' image compares 1.25 with 0.833 and draws at 667x500 from the rectangle's top-left.
            If ResultRect.Width / imgWidth <= ResultRect.Height / imgHeight Then
                scale = CSng(ResultRect.Width / imgWidth)
            Else
                scale = CSng(ResultRect.Height / imgHeight)
            End If
            gr.DrawImage(MargeImage, CSng(ResultRect.X), CSng(ResultRect.Y), imgWidth * scale, imgHeight * scale)
            MargeImage.Dispose()
            MargeImage = Nothing
        End If
        ' The print layers were painted into the shared LayerSet, so their images are released
        ' here rather than kept for screen display.
        For Each LayerItem In ArrayLayerItem
            LayerItem.DisposeImage()
        Next

    End Sub
#Region "選択反転表示フレーム定数"

#End Region
End Class
