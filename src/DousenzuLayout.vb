' Holds the editing state behind the ucDousenzu_Document canvas and turns its mouse and key events
' into edits of the DataTables reached through MSP.DSZ: Dousen lines and their points, shapes,
' legends and the base-point scale. ActiveControlMode decides what each mouse handler does. In
' Pointer mode MouseDown fills ArySelectionSet and SetSelectionGripPoints boxes it; hovering over
' the box swaps in a grip mode, and MouseMove drags the items or grips until MouseUp writes one
' history entry. Screen positions become drawing coordinates through
' DisplaySet.GetAbsoluteCoordinates before any row is touched. Interactive edits repaint single
' layers with PaintContent and compose them with MargeLayers, while RefreshDousenzu repaints every
' layer on bgwPaint; both paths go through PaintContent and share LayerLock.
Imports System.ComponentModel

Public Class DousenzuLayout

    ''' <summary>
    ''' Composed view bitmap at DisplaySet.Size. MargeLayers disposes the previous bitmap and builds
    ''' a new one on each call, so a reference held elsewhere points at a disposed bitmap after the
    ''' next compose.
    ''' </summary>
    Public IMG As Bitmap
    ''' <summary>
    ''' Drawing-coordinate area covered by the layer images. MargeLayers finds it by mapping the
    ''' screen corners (0,0) and ImageSize back through the ImageOffset and ImageScale snapshot
    ''' taken in RefreshDousenzu.
    ''' </summary>
    Public ImgCoordinatesRect As RectangleF
    ''' <summary>
    ''' Created in the constructor. PaintContent repaints its layers one at a time and MargeLayers
    ''' composes them, so it must exist before either of them runs.
    ''' </summary>
    Public LayerSet As LayerSetItem_Dousenzu
    ''' <summary>
    ''' Acts as the gate for editing and rendering: RefreshDousenzu, SetFloorBaseTable,
    ''' SetDousenPoint, DelDousen and the other line edits return early while it is Nothing.
    ''' </summary>
    Public FloorImgSet As clsImageSet
    ''' <summary>
    ''' Current view transform (Offset, Scale, Size), plus the Image* snapshot of it that the
    ''' background render and MargeLayers use.
    ''' </summary>
    Public DisplaySet As New DisplaySet

    Public DSZ_DOC As ucDousenzu_Document
    Private _DSZ_Layout As DousenzuLayout

    ''' <summary>
    ''' Chooses the branch taken in each mouse handler and the cursor in SetCursor. Hovering over a
    ''' selection grip overwrites it with a SelectionGrip mode, and LastControlMode is the mode it
    ''' falls back to.
    ''' </summary>
    Public ActiveControlMode As ControlMode
    ''' <summary>
    ''' Mode restored by SetSelectionGripControlMode when the pointer is off every grip, and by
    ''' DeleteSelectionItem after it empties the selection.
    ''' </summary>
    Public LastControlMode As ControlMode

    Public Property DSZ_Layout As DousenzuLayout
        Get
            Return _DSZ_Layout
        End Get
        Set(value As DousenzuLayout)
            _DSZ_Layout = value
        End Set
    End Property

    ''' <summary>
    ''' Metres per drawing unit on each axis, as computed by GetResolution. Both fields are -1 while
    ''' the horizontal base points still hold the default marker.
    ''' </summary>
    Public Structure Resolution
        Dim HOR As Single
        Dim VER As Single
    End Structure

    ''' <summary>
    ''' Values 0 to 16 and 27 are tools. Values 17 to 26 are set by SetSelectionGripControlMode
    ''' while the pointer hovers over a grip, and they drive the grip branches of MouseMove.
    ''' </summary>
    Public Enum ControlMode
        Pointer = 0
        Move = 1
        ZoomIn = 2
        ZoomOut = 3
        SetScaleX = 4
        SetScaleY = 5
        SetDirection = 6
        AddTextLabel = 7
        DelTextLabel = 8
        SetPrintArea = 9
        AddDousen = 10
        DelDousen = 11
        ShapeRectangle = 12
        ShapeEllipse = 13
        ShapeHalfEllipseRectangle = 14
        ShapeRoundedRectangle = 15
        Text = 16
        SelectionGripRotation = 17
        SelectionGripTopLeft = 18
        SelectionGripTopMid = 19
        SelectionGripTopRight = 20
        SelectionGripMidLeft = 21
        SelectionGripMidMid = 22
        SelectionGripMidRight = 23
        SelectionGripBottomLeft = 24
        SelectionGripBottomMid = 25
        SelectionGripBottomRight = 26
        MoveLegend = 27
    End Enum

    ''' <summary>
    ''' Describes one base line while it is drawn. P1 and P2 are drawing coordinates, and
    ''' IsFirstSetted flips on each accepted click: False means the next press starts a new line,
    ''' True means the next press or drag end asks for the line's length.
    ''' </summary>
    Public Structure BaseSet
        Dim IsFirstSetted As Boolean
        Dim P1 As PointF
        Dim P2 As PointF
        Dim Distance As Integer
    End Structure

    Public Enum BaseType
        HOR
        VER
    End Enum

    'カーソル関連のプロパテイ
    Public Const Resource_Cursor = "Resource\Cursor"
    Public Const curName_TargetPoint = "TargetPoint.cur"
    Public Const curName_TargetPointHor = "TargetPointHor.cur"
    Public Const curName_TargetPointVer = "TargetPointVer.cur"
    Public Const curName_TextLabel = "TextLabel.cur"
    Public Const curName_ZoomIn = "ZoomIn.cur"
    Public Const curName_ZoomOut = "ZoomOut.cur"
    Public Const curName_Rotation = "Rotation.cur"
    Public Const curName_AddDousen = "AddDousen.cur"
    Public Const curName_DelDousen = "DelDousen.cur"
    ''' <summary>
    ''' Each name serves twice: as the resource file that LoadCursors looks up, and as the key under
    ''' which the loaded Cursor is stored in colCursor, which SetCursor reads back.
    ''' </summary>
    Public AryCurName() As String = {curName_TargetPoint, curName_TargetPointHor, curName_TargetPointVer, curName_TextLabel, curName_ZoomIn, curName_ZoomOut, curName_Rotation, curName_AddDousen, curName_DelDousen}
    Public colCursor As New Collection

    Public BasePointHor As New BaseSet
    Public BasePointVer As New BaseSet
    Public DefaultBasePoint As New Point(Short.MinValue, Short.MinValue) 'ベースポイントの初期化値

    ''' <summary>
    ''' Set by a left-button MouseDown and cleared by the left-button MouseUp. MouseMove drags only
    ''' while it is True.
    ''' </summary>
    Public IsMouseDown As Boolean
    ''' <summary>
    ''' Raised during a gesture by the modes that change data. MouseUp writes one history entry and
    ''' clears it, so a drag made of many moves becomes one undo step.
    ''' </summary>
    Public IsAddHistory As Boolean

    '選択
    Public ActSelectionSet As New SelectionSet

    ''' <summary>
    ''' Kind of item a SelectionSet holds. PreviewKeyDown and MouseMove dispatch on it, while
    ''' DeleteSelectionItem and SetSelectionGripPoints dispatch on the row's table name instead.
    ''' </summary>
    Public Enum SelectionType
        None
        Shape
        Text
        Dousen
        DousenPoint
        Legend
    End Enum

    ''' <summary>
    ''' Item under edit. Rect and OffsetSize are in drawing coordinates, and OffsetSize is the item
    ''' origin minus the press point. A drag therefore puts the origin at pointer + offset and keeps
    ''' the grab point under the cursor: a shape at (100,50) pressed at (110,60) gets (-10,-10), and
    ''' with the pointer at (130,90) it lands at (120,80).
    ''' </summary>
    Public Structure SelectionSet
        Dim Type As SelectionType

        Dim Rect As RectangleF '動的設定
        Dim Index As Integer
        Dim DR As DataRow

        Dim OffsetSize As SizeF
    End Structure

    ''' <summary>
    ''' Starts as an empty array rather than Nothing so that Length checks work. The Select methods
    ''' grow it by one with ReDim Preserve, and a press in Pointer mode empties it first.
    ''' </summary>
    Public ArySelectionSet() As SelectionSet = {}

    '選択ハンドル
    Public SelectGripPoints As New SelectionGripPoints
    ''' <summary>
    ''' Hit radius in drawing units. It is compared against distances that are not divided by Scale,
    ''' so it covers 16 screen pixels at Scale 2 and 4 at Scale 0.5.
    ''' </summary>
    Public GripRange As Single = 8

    ''' <summary>
    ''' Ten grip positions named by their place on the selection box; Rotation sits above TopMid.
    ''' </summary>
    Public Structure SelectionGripPoints
        Dim Rotation As PointF
        Dim TopLeft As PointF
        Dim TopMid As PointF
        Dim TopRight As PointF
        Dim MidLeft As PointF
        Dim MidMid As PointF
        Dim MidRight As PointF
        Dim BottomLeft As PointF
        Dim BottomMid As PointF
        Dim BottomRight As PointF
    End Structure

    '貼り付け・切り取り関連
    Public Enum SelectionEditMode
        None = 0
        Copy = 1 '複製
        Cut = 2
    End Enum
    Public Structure EditSet
        Dim EditMode As SelectionEditMode
        Dim Rect As RectangleF
    End Structure

    Public IsLockRefreshPaint As Boolean '再描画を一時中止

    Public IsPainting As Boolean
    ''' <summary>
    ''' Background renderer used by RefreshDousenzu. It supports cancellation, so a newer refresh
    ''' can stop an older run, and the completion handler then starts the render again.
    ''' </summary>
    Public bgwPaint As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' An empty value means the next AddDousen click creates a new line row. IsNewDousen also
    ''' treats an ID that is missing from DT_Dousen the same way.
    ''' </summary>
    Public ActiveDousenID As String '現在作成中の動線ID
    Public ActiveDousenDefineID As String '現在描画中の動線の動線種別のID

    ''' <summary>
    ''' Resets the view and the selection, wires the three bgwPaint events, loads the cursor files
    ''' and creates LayerSet last.
    ''' </summary>
    Public Sub New()
        Call Initialize()

        'バックグラウンド処理をバインド
        bgwPaint = New System.ComponentModel.BackgroundWorker
        bgwPaint.WorkerReportsProgress = True
        bgwPaint.WorkerSupportsCancellation = True
        AddHandler bgwPaint.DoWork, AddressOf bgwPaint_DoWork
        AddHandler bgwPaint.ProgressChanged, AddressOf bgwPaint_ProgressChanged
        AddHandler bgwPaint.RunWorkerCompleted, AddressOf bgwPaint_RunWorkerCompleted

        Call LoadCursors()

        LayerSet = New LayerSetItem_Dousenzu

    End Sub

    ''' <summary>
    ''' Resets DisplaySet and empties the selection. Both base-line drafts go back to IsFirstSetted
    ''' False with zero points, while the coordinates stored in MSP.DSZ.BaseScale stay as they are.
    ''' </summary>
    Public Sub Initialize()
        DisplaySet.Initialize()

        BasePointHor = New BaseSet
        BasePointVer = New BaseSet
        ArySelectionSet = {}
    End Sub

    'カーソルの読み込み
    Public Sub LoadCursors()
        With Me
            Dim Asm As System.Reflection.Assembly = Me.GetType.Assembly
            Dim CurStream As IO.Stream
            Dim Cursor As Cursor

            For Each curName In AryCurName
                CurStream = General.GetResourceStream(Asm, .Resource_Cursor, curName)

                If IsNothing(CurStream) = False Then
                    Cursor = New Cursor(CurStream)
                    .colCursor.Add(Cursor, curName)
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Maps ActiveControlMode to a cursor. Modes with no case, such as SetScaleX, AddDousen or
    ''' SelectionGripMidMid, leave the control's cursor as it was. A custom cursor whose key was
    ''' never loaded makes the Collection lookup throw, and the Catch then falls back to
    ''' Cursors.Default.
    ''' </summary>
    Public Sub SetCursor(ByRef Control As Windows.Forms.Control)
        Try
            With Me
                If IsNothing(Control) = True Then

                Else
                    Dim ACM As ControlMode = .ActiveControlMode

                    Select Case ACM
                        Case ControlMode.Pointer
                            Control.Cursor = Cursors.Arrow

                        Case ControlMode.Move
                            Control.Cursor = Cursors.SizeAll

                        Case ControlMode.ZoomIn
                            Control.Cursor = .colCursor(.curName_ZoomIn)

                        Case ControlMode.ZoomOut
                            Control.Cursor = .colCursor(.curName_ZoomOut)

                        Case ControlMode.SelectionGripRotation
                            Control.Cursor = .colCursor(.curName_Rotation)

                        Case ControlMode.ShapeRectangle, ControlMode.ShapeEllipse,
                         ControlMode.ShapeHalfEllipseRectangle, ControlMode.ShapeRoundedRectangle
                            Control.Cursor = Cursors.Cross

                        Case ControlMode.SelectionGripTopLeft
                            Control.Cursor = Cursors.SizeNWSE

                        Case ControlMode.SelectionGripTopMid
                            Control.Cursor = Cursors.SizeNS

                        Case ControlMode.SelectionGripTopRight
                            Control.Cursor = Cursors.SizeNESW

                        Case ControlMode.SelectionGripMidLeft
                            Control.Cursor = Cursors.SizeWE

                        Case ControlMode.SelectionGripMidRight
                            Control.Cursor = Cursors.SizeWE

                        Case ControlMode.SelectionGripBottomLeft
                            Control.Cursor = Cursors.SizeNESW

                        Case ControlMode.SelectionGripBottomMid
                            Control.Cursor = Cursors.SizeNS

                        Case ControlMode.SelectionGripBottomRight
                            Control.Cursor = Cursors.SizeNWSE

                    End Select
                End If
            End With

        Catch ex As Exception
            Control.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' BaseSet is a structure, so it is passed ByRef; that way the caller's BasePointHor or
    ''' BasePointVer field receives P1, the press point in drawing coordinates.
    ''' </summary>
    Public Sub SetStartPoint(Location As Point, ByRef BaseSet As BaseSet)
        With Me

            BaseSet.P1 = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)
        End With
    End Sub

    ''' <summary>
    ''' Sets P2 from the pointer, then copies one coordinate from P1 so the line stays straight: for
    ''' HOR with P1 (100,200) and the pointer at (350,215), P2 becomes (350,200). It then passes the
    ''' points on to MSP.DSZ.BaseScale.
    ''' </summary>
    Public Sub SetEndPoint(Location As Point, ByRef BaseSet As BaseSet, BaseType As BaseType, IsMouseDown As Boolean)
        With Me

            BaseSet.P2 = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

            '横方向の基準軸を引く場合は、X軸をマウスの位置に関係なく固定。縦方向は、Y軸を関係なしなく固定するため
            If BaseType = DousenzuLayout.BaseType.HOR Then
                BaseSet.P2.Y = BaseSet.P1.Y 'Y座標を固定
            Else
                BaseSet.P2.X = BaseSet.P1.X 'X座標を固定
            End If

            SetFloorBaseTable(BaseSet, BaseType, IsMouseDown)
        End With

    End Sub

    ''' <summary>
    ''' Copies a base line into MSP.DSZ.BaseScale and, in its second phase, asks for the line's real
    ''' length. While IsFirstSetted is False both start and end are stored; once it is True only the
    ''' end moves, so the start chosen on the first press is kept. The prompt appears only when
    ''' IsFirstSetted is True and IsMouseDown is True, which MouseDown and MouseUp pass and
    ''' MouseMove does not.
    ''' </summary>
    Public Sub SetFloorBaseTable(ByRef BaseSet As BaseSet, BaseType As BaseType, IsMouseDown As Boolean)

        With Me
            If IsNothing(.FloorImgSet) = True Then
                Exit Sub
            End If

            If BaseType = DousenzuLayout.BaseType.HOR Then
                If BaseSet.IsFirstSetted = False Then '第一回目の設定時, 開始座標をセットする
                    MSP.DSZ.BaseScale.BaseHor1X = BaseSet.P1.X
                    MSP.DSZ.BaseScale.BaseHor1Y = BaseSet.P1.Y
                End If
                MSP.DSZ.BaseScale.BaseHor2X = BaseSet.P2.X
                MSP.DSZ.BaseScale.BaseHor2Y = BaseSet.P2.Y

            Else
                If BaseSet.IsFirstSetted = False Then '第一回目の設定時, 開始座標をセットする
                    MSP.DSZ.BaseScale.BaseVer1X = BaseSet.P1.X
                    MSP.DSZ.BaseScale.BaseVer1Y = BaseSet.P1.Y
                End If
                MSP.DSZ.BaseScale.BaseVer2X = BaseSet.P2.X
                MSP.DSZ.BaseScale.BaseVer2Y = BaseSet.P2.Y

            End If

            '第2回目の設定時, 寸法入力
            If BaseSet.IsFirstSetted = True Then

                If IsMouseDown = True Then
                    ' Starting value for the prompt; it is replaced by the stored axis distance
                    ' before the first prompt opens.
                    Dim Dist As Single = 1000

                    Dim strBaseType As String
                    If BaseType = DousenzuLayout.BaseType.HOR Then
                        Dist = MSP.DSZ.BaseScale.BaseHorDistance
                        strBaseType = "横方向"
                    Else
                        Dist = MSP.DSZ.BaseScale.BaseVerDistance
                        strBaseType = "縦方向"
                    End If

                    Dim IsCancel As Boolean = False

                    ' Val turns a cancelled prompt (empty text) or non-numeric text into 0, which
                    ' ends the loop without saving. Values below 1000 or above 1000000 open the
                    ' prompt again. Because Dist now holds the rejected entry, the prompt shows
                    ' it: typing 500 reopens the box with 500 filled in.
                    Do
                        Dist = CSng(Val(InputBox(strBaseType & "の基準距離をミリメートルで設定して下さい。 " & "[1000-1000000]" & " mm", My.Application.Info.Title, CStr(Dist))))
                        If Dist = 0 Then
                            IsCancel = True
                            Exit Do

                        ElseIf Dist < 1000 Then
                            '1000より小さい場合もう一度

                        ElseIf Dist > 1000000.0F Then
                            '1000000より大きい場合もう一度

                        Else
                            '1000-1000000の場合抜ける
                            Exit Do

                        End If
                    Loop

                    ' An accepted length resets the axis fix rate to 1, so GetResolution uses the
                    ' raw distance between the points.
                    If IsCancel = False Then
                        If BaseType = DousenzuLayout.BaseType.HOR Then
                            MSP.DSZ.BaseScale.BaseHorDistance = Dist
                            MSP.DSZ.BaseScale.BaseHorFixRate = 1
                        Else
                            MSP.DSZ.BaseScale.BaseVerDistance = Dist
                            MSP.DSZ.BaseScale.BaseVerFixRate = 1
                        End If
                    End If
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' False while no image set is loaded; otherwise the answer depends only on the stored base
    ''' points.
    ''' </summary>
    Public Function IsSetBasePoint() As Boolean

        Dim RetBoo As Boolean = True

        With Me

            If IsNothing(.FloorImgSet) = True Then
                RetBoo = False
            Else
                RetBoo = IsSetBasePoint(.FloorImgSet)
            End If
        End With

        Return RetBoo
    End Function

    ''' <summary>
    ''' A base line whose two X values (horizontal) or two Y values (vertical) match has no length.
    ''' GetResolution divides by that length, so such a scale counts as not set.
    ''' </summary>
    Public Function IsSetBasePoint(ImgSet As clsImageSet) As Boolean
        Dim RetBool As Boolean = True
        With Me
            If IsNothing(ImgSet) = True Then
                'ImgSetがセットされていない場合
                RetBool = False
                Return RetBool
            ElseIf MSP.DSZ.BaseScale.BaseHor1X = MSP.DSZ.BaseScale.BaseHor2X Then
                'ベースポイントの座標が横方向が等しい場合
                RetBool = False
                Return RetBool
            ElseIf MSP.DSZ.BaseScale.BaseVer1Y = MSP.DSZ.BaseScale.BaseVer2Y Then
                'ベースポイントの座標が縦方向が等しい場合
                RetBool = False
                Return RetBool
            End If
        End With

        Return RetBool
    End Function

    '動線が描画されていない場合に、動線種別にしたがって、新規で割り当てる色を決定する関数
    Public Function GetDefaultIndexHexColor(ByVal Index As Integer) As String
        Dim strColor As String

        Select Case Index
            Case 0
                strColor = "#FFFF0000" '赤
            Case 1
                strColor = "#FF008800" '緑
            Case 2
                strColor = "#FF0000FF" '青
            Case 3
                strColor = "#FFFF8800" '橙
            Case 4
                strColor = "#FF00FFFF" '水色
            Case 5
                strColor = "#FFFF00FF" '紫
            Case Else
                strColor = "#FF000000" '黒
        End Select

        Return strColor
    End Function

    ''' <summary>
    ''' Returns ten points for a rectangle rotated Deg degrees about its centre C. Indexes 0 to 7
    ''' run clockwise from the top-left corner (top-left, top-mid, top-right, mid-right,
    ''' bottom-right, bottom-mid, bottom-left, mid-left), 8 is the rotation handle and 9 is the
    ''' unrotated centre. This order differs from the field order of SelectionGripPoints.
    ''' </summary>
    Public Function GetGripPoints(X As Single, Y As Single, W As Single, H As Single, Deg As Single, DisplaySet As DisplaySet) As PointF()
        Dim C As New PointF(X + W / 2, Y + H / 2)
        Dim Pt(7) As PointF
        Dim Ret(9) As PointF

        Pt(0).X = X
        Pt(0).Y = Y
        Pt(1).X = X + W / 2
        Pt(1).Y = Y
        Pt(2).X = X + W
        Pt(2).Y = Y
        Pt(3).X = X + W
        Pt(3).Y = Y + H / 2
        Pt(4).X = X + W
        Pt(4).Y = Y + H
        Pt(5).X = X + W / 2
        Pt(5).Y = Y + H
        Pt(6).X = X
        Pt(6).Y = Y + H
        Pt(7).X = X
        Pt(7).Y = Y + H / 2

        For Idx As Integer = 0 To Pt.Length - 1
            Ret(Idx) = General.RotatePoint(Pt(Idx), C, Deg) '逆回転
        Next

        Dim RP As New PointF
        ' The rotation handle sits 48 screen pixels (32 + 16) beyond the top-mid point, in the
        ' rotated upward direction Deg - 90; dividing by Scale turns pixels into drawing units. At
        ' Deg 0 the cosine is 0 and the sine is -1, so at Scale 2 the handle is 24 units straight
        ' above Ret(1).
        RP.X = Ret(1).X + (Math.Cos((Deg - 90) / 180 * Math.PI) * (32 + 16 * 1) / DisplaySet.Scale)
        RP.Y = Ret(1).Y + (Math.Sin((Deg - 90) / 180 * Math.PI) * (32 + 16 * 1) / DisplaySet.Scale)

        Ret(8).X = RP.X
        Ret(8).Y = RP.Y
        Ret(9).X = C.X
        Ret(9).Y = C.Y

        GetGripPoints = Ret

    End Function

    ''' <summary>
    ''' Arrow keys nudge the selection or, with nothing selected, scroll the view. Ctrl+Z undoes,
    ''' Ctrl+Shift+Z redoes and Delete removes the selection. Modifiers are compared for equality,
    ''' so Ctrl+Shift+Z does not also match the Ctrl-only undo branch. Escape is handled in a
    ''' separate If after the chain.
    ''' </summary>
    Public Sub PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs)

        With Me

            If e.KeyCode = Keys.Up _
            OrElse e.KeyCode = Keys.Down _
            OrElse e.KeyCode = Keys.Left _
            OrElse e.KeyCode = Keys.Right Then

                If .ArySelectionSet.Length > 0 Then

                    ' Step in drawing units: 10 per key press, or 1 when Ctrl alone is held.
                    Dim VL As Single
                    If e.Modifiers = Keys.Control Then
                        VL = 1
                    Else
                        VL = 10
                    End If

                    Dim MoveSize As SizeF

                    If e.KeyCode = Keys.Up Then
                        MoveSize = New Size(0, -VL)

                    ElseIf e.KeyCode = Keys.Down Then
                        MoveSize = New Size(0, VL)

                    ElseIf e.KeyCode = Keys.Left Then
                        MoveSize = New Size(-VL, 0)

                    ElseIf e.KeyCode = Keys.Right Then
                        MoveSize = New Size(VL, 0)

                    End If

                    ' Only shape, line and line-point rows are moved. Legend and text selections
                    ' fall to Case Else and stay where they are.
                    For Each SelectionSet As DousenzuLayout.SelectionSet In .ArySelectionSet
                        Select Case SelectionSet.Type
                            Case SelectionType.Shape
                                MSP.DSZ.Shape.MoveShape(SelectionSet.DR, MoveSize)
                            Case SelectionType.Dousen
                                MSP.DSZ.Dousen.MoveDousen(SelectionSet.DR, MoveSize)
                            Case SelectionType.DousenPoint
                                MSP.DSZ.Dousen.MoveDousenPoint(SelectionSet.DR, MoveSize, True)
                            Case Else

                        End Select
                    Next

                Else

                    ' With nothing selected, the arrows scroll by one wheel step; True selects
                    ' horizontal scrolling for Left and Right.
                    If e.KeyCode = Keys.Up Then
                        .DisplaySet.WheelMove(1, False)
                    ElseIf e.KeyCode = Keys.Down Then
                        .DisplaySet.WheelMove(-1, False)
                    ElseIf e.KeyCode = Keys.Left Then
                        .DisplaySet.WheelMove(1, True)
                    ElseIf e.KeyCode = Keys.Right Then
                        .DisplaySet.WheelMove(-1, True)
                    End If
                End If

                ' Every arrow key press ends with a full background render, whether rows moved or
                ' the view scrolled.
                Call RefreshDousenzu() '再描画

            ElseIf e.Modifiers = (Keys.Control Or Keys.Shift) Then

                If e.KeyCode = Keys.Z Then
                    If MSP.HST.IsEnableRedo Then
                        Call MSP.HST.ReDo()
                    End If
                End If

            ElseIf e.Modifiers = Keys.Control Then

                If e.KeyCode = Keys.Z Then
                    If MSP.HST.IsEnableUndo Then
                        Call MSP.HST.UnDo()
                    End If
                End If

            ElseIf e.KeyCode = Keys.Delete Then

                ' Deletion is followed by a full render so the removed rows leave the layer
                ' images.
                Call DeleteSelectionItem()
                Call RefreshDousenzu() '再描画

            End If

            'ESCキーが押された場合
            If e.KeyCode = Keys.Escape Then
                ' In AddDousen mode, Escape ends the line being drawn by clearing ActiveDousenID,
                ' so the next click starts a new line instead of extending it.
                Select Case .ActiveControlMode

                    Case DousenzuLayout.ControlMode.SetScaleX, DousenzuLayout.ControlMode.SetScaleY, DousenzuLayout.ControlMode.Pointer

                    Case DousenzuLayout.ControlMode.AddDousen

                        If .ActiveDousenID <> "" Then
                            .ActiveDousenID = "" '動線追加を途中でキャンセルした場合
                        End If

                    Case DousenzuLayout.ControlMode.DelDousen

                End Select
                MSP.ucDSZ_DOC.Refresh()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Removes each selected row through the owner of its table, dispatching on
    ''' DataRow.Table.TableName rather than on SelectionType. Rows from other tables, such as
    ''' legends, are not removed.
    ''' </summary>
    Public Sub DeleteSelectionItem()
        With Me
            For Each SelectionSet As DousenzuLayout.SelectionSet In .ArySelectionSet

                Select Case SelectionSet.DR.Table.TableName
                    Case "Shape"

                        MSP.DSZ.Shape.RemoveShape(SelectionSet.DR)

                    Case "Text"

                        MSP.DSZ.Text.RemoveText(SelectionSet.DR)

                    Case "Dousen"

                        MSP.DSZ.Dousen.RemoveDousen(SelectionSet.DR)

                    Case "DousenPoint"

                        MSP.DSZ.Dousen.RemoveDousenPoint(SelectionSet.DR)

                End Select

            Next

            ' The selection is cleared afterwards so no removed row stays selected, and a grip mode
            ' set by hovering over it returns to the mode it replaced.
            .ArySelectionSet = {}
            .ActiveControlMode = .LastControlMode
            Call SetCursor(MSP.ucDSZ_DOC)
        End With
    End Sub

    ''' <summary>
    ''' Replaces every legend row with two standard legends placed side by side at the top left. The
    ''' first spans X 8 to 328 (8 + 320), so the second starts at X 328. SetLegendSize then sizes
    ''' both to their item counts.
    ''' </summary>
    Public Sub FixWithoutLegend()

        MSP.DSZ.Legend.DT_Legend.Rows.Clear()

        MSP.DSZ.Legend.AddLegend(New Point(8, 8), MSP_Legend.LegendType.DSZ_Dousen, 320, 24, -1)
        MSP.DSZ.Legend.AddLegend(New Point(328, 8), MSP_Legend.LegendType.DSZ_kuiki, 240, 24, -1)

        SetLegendSize()

    End Sub

    ''' <summary>
    ''' Takes the first row of each legend type from DT_Legend, so one of each must exist, as
    ''' FixWithoutLegend ensures; Select(...)(0) fails on an empty result. The Dousen legend is
    ''' sized for all Kondate plus Shokuzai define rows, and the kuiki legend for the KuikiDefine
    ''' rows flagged IsLegendItem.
    ''' </summary>
    Public Sub SetLegendSize()

        Dim DR_Legend As DataRow
        Dim SelectedCount As Integer

        DR_Legend = MSP.DSZ.Legend.DT_Legend.Select("[Legend_Type] =" & MSP_Legend.LegendType.DSZ_Dousen)(0)
        SelectedCount = MSP.DSZ.DousenDefine_Kondate.DT_DsnKondate.Rows.Count + MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows.Count
        MSP.DSZ.Legend.SetSize(DR_Legend, SelectedCount)

        DR_Legend = MSP.DSZ.Legend.DT_Legend.Select("[Legend_Type] =" & MSP_Legend.LegendType.DSZ_kuiki)(0)
        SelectedCount = MSP.KTH.KuikiDefine.DT_KuikiDefine.Select("[IsLegendItem] = TRUE").Length
        MSP.DSZ.Legend.SetSize(DR_Legend, SelectedCount)

    End Sub

    ''' <summary>
    ''' Hit-tests legends in DT_Legend order against their stored boxes, edges included. The first
    ''' hit is appended to ArySelectionSet with its press offset, and later legends under the same
    ''' point are not considered.
    ''' </summary>
    Public Sub SelectLegend(Location As Point)

        With Me
            Dim DR_Legends() As DataRow = MSP.DSZ.Legend.DT_Legend.Select("")
            Dim DR_Legend As DataRow

            Dim LegendID As String
            Dim BaseX As Single
            Dim BaseY As Single
            Dim LegendWidth As Single
            Dim LegendHeight As Single

            ' The press is converted once to drawing coordinates, the same space the legend boxes
            ' are stored in.
            Dim OrgPos As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

            For Each DR_Legend In DR_Legends

                LegendID = DR_Legend("Legend_ID")
                BaseX = CSng(DR_Legend("Legend_X"))
                BaseY = CSng(DR_Legend("Legend_Y"))
                LegendWidth = CSng(DR_Legend("Legend_Width"))
                LegendHeight = CSng(DR_Legend("Legend_Height"))

                If BaseX <= OrgPos.X AndAlso OrgPos.X <= BaseX + LegendWidth _
                  AndAlso BaseY <= OrgPos.Y AndAlso OrgPos.Y <= BaseY + LegendHeight Then

                    ' ReDim Preserve grows the array by one, and the new last element is then
                    ' filled field by field in place.
                    ReDim Preserve .ArySelectionSet(.ArySelectionSet.Length)
                    .ArySelectionSet(.ArySelectionSet.Length - 1).DR = DR_Legend
                    .ArySelectionSet(.ArySelectionSet.Length - 1).Index = DR_Legend.Table.Rows.IndexOf(DR_Legend)
                    .ArySelectionSet(.ArySelectionSet.Length - 1).Rect = New RectangleF(BaseX, BaseY, LegendWidth, LegendHeight)
                    .ArySelectionSet(.ArySelectionSet.Length - 1).OffsetSize = New SizeF(BaseX - OrgPos.X, BaseY - OrgPos.Y)
                    .ArySelectionSet(.ArySelectionSet.Length - 1).Type = SelectionType.Legend

                    Exit For
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Places the legend at pointer + OffsetSize in drawing coordinates. The position is absolute
    ''' and based on the press, so repeated moves do not add up drift.
    ''' </summary>
    Public Sub MoveLegend(Location As System.Drawing.PointF, OffsetSize As SizeF, ByRef DR_Legend As DataRow)

        Dim AbsolutePos As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

        Dim NewLocationX As Single = AbsolutePos.X + OffsetSize.Width
        Dim NewLocationY As Single = AbsolutePos.Y + OffsetSize.Height

        DR_Legend("Legend_X") = NewLocationX
        DR_Legend("Legend_Y") = NewLocationY

    End Sub

    Public Sub MouseEnter(sender As Object, e As System.EventArgs)

    End Sub

    Public Sub MouseLeave(sender As Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Reacts only in Pointer mode. A double-click on a shape makes it the only selection and opens
    ''' frmSetShape, filled from the shape row and its linked text row; on OK the rows are updated,
    ''' two layers are repainted and a history entry is added. Anywhere else, a point is inserted
    ''' into the nearest line edge, and IsAddHistory is left set for MouseUp to write.
    ''' </summary>
    Public Sub MouseDoubleClick(sender As Object, e As MouseEventArgs)

        With Me

            Select Case .ActiveControlMode
                Case ControlMode.Pointer

                    ' Picks the topmost shape by Shape_ZOrder whose own outline contains the
                    ' point. A miss returns a SelectionSet whose Type is None, which sends control
                    ' to the Else branch.
                    .ActSelectionSet = MSP.DSZ.Layout.GetSelectionSet_ShapeFromLocation(e.Location, .DisplaySet)

                    If IsNothing(.ActSelectionSet) = False AndAlso .ActSelectionSet.Type = SelectionType.Shape Then

                        ' The double-clicked shape replaces any earlier selection as the only
                        ' selected item.
                        ReDim .ArySelectionSet(0)
                        .ArySelectionSet(0) = .ActSelectionSet

                        Dim DR_Shape As DataRow
                        Dim DR_Text As DataRow
                        Dim ShapeDlg As New frmSetShape

                        Try
                            DR_Shape = ActSelectionSet.DR
                            ' The shape's caption lives in a separate Text row, found through
                            ' Shape_TextID. Without that row the caption fields keep the dialog's
                            ' defaults and are not written back.
                            DR_Text = MSP.DSZ.Text.GetDR(DR_Shape.Item("Shape_TextID"))
                            If IsNothing(DR_Text) = False Then
                                ShapeDlg.txtShapeCaption.Text = DR_Text.Item("Text_String").ToString
                                ShapeDlg.cmbFontSize.Text = Val(DR_Text.Item("Text_FontSize").ToString)

                                ShapeDlg.picFontColor.BackColor = General_Graphics.GetColor_fromHexColor(DR_Text.Item("Text_Color").ToString)

                            End If

                            ShapeDlg.cmbBorderLinewidth.Text = DR_Shape.Item("Shape_BorderWidth")
                            ShapeDlg.picBorderColor.BackColor = General_Graphics.GetColor_fromHexColor(DR_Shape.Item("Shape_BorderColor"))

                            ShapeDlg.picBackgroundColor.BackColor = General_Graphics.GetColor_fromHexColor(DR_Shape.Item("Shape_BackgroundColor"))

                            ' A stored "NaN" size disables the field and DBNull shows 0. Unless
                            ' the user types a positive value, the field yields 0 on OK, and the
                            ' saved size stays unchanged because only positive values are applied.
                            If IsDBNull(DR_Shape.Item("Shape_W_mm")) = False Then
                                If DR_Shape.Item("Shape_W_mm").ToString = "NaN" Then
                                    ShapeDlg.txtW_mm.Enabled = False
                                Else
                                    ShapeDlg.txtW_mm.Text = DR_Shape.Item("Shape_W_mm")
                                End If
                            Else
                                ShapeDlg.txtW_mm.Text = 0
                            End If

                            If IsDBNull(DR_Shape.Item("Shape_H_mm")) = False Then
                                If DR_Shape.Item("Shape_H_mm").ToString = "NaN" Then
                                    ShapeDlg.txtH_mm.Enabled = False
                                Else
                                    ShapeDlg.txtH_mm.Text = DR_Shape.Item("Shape_H_mm")
                                End If
                            Else
                                ShapeDlg.txtH_mm.Text = 0
                            End If

                            ShapeDlg.ColorDialog1.CustomColors = MSP.CNF.CustomColors
                            ' Rows change only on OK. Cancel leaves them untouched, and the
                            ' Finally disposes the dialog either way.
                            If ShapeDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                                If IsNothing(DR_Text) = False Then

                                    DR_Text.Item("Text_String") = ShapeDlg.txtShapeCaption.Text
                                    DR_Text.Item("Text_FontSize") = Val(ShapeDlg.cmbFontSize.Text)
                                    DR_Text.Item("Text_Color") = General_Graphics.GetHexColor_fromColor(ShapeDlg.picFontColor.BackColor)
                                End If

                                DR_Shape.Item("Shape_BorderWidth") = Val(ShapeDlg.cmbBorderLinewidth.Text)
                                DR_Shape.Item("Shape_BorderColor") = General_Graphics.GetHexColor_fromColor(ShapeDlg.picBorderColor.BackColor)
                                DR_Shape.Item("Shape_BackgroundColor") = General_Graphics.GetHexColor_fromColor(ShapeDlg.picBackgroundColor.BackColor)

                                Dim W_mm As Single = CSng(Val(ShapeDlg.txtW_mm.Text))
                                Dim H_mm As Single = CSng(Val(ShapeDlg.txtH_mm.Text))

                                Dim Resolution As Resolution = GetResolution()

                                ' Millimetres become drawing units through the calibrated
                                ' resolution; for example, 8000 mm at 0.02 m per unit becomes a
                                ' Shape_Width of 400.
                                If W_mm > 0 Then
                                    DR_Shape.Item("Shape_W_mm") = W_mm
                                    DR_Shape.Item("Shape_Width") = GetHorizontalPixel(W_mm, Resolution.HOR)
                                End If

                                If H_mm > 0 Then
                                    DR_Shape.Item("Shape_H_mm") = H_mm
                                    DR_Shape.Item("Shape_Height") = GetHorizontalPixel(H_mm, Resolution.VER)
                                End If

                                Dim CX As Single = CSng(DR_Shape.Item("Shape_X"))
                                Dim CY As Single = CSng(DR_Shape.Item("Shape_Y"))
                                Dim W As Single = CSng(DR_Shape.Item("Shape_Width"))
                                Dim H As Single = CSng(DR_Shape.Item("Shape_Height"))
                                ' Keeps ActSelectionSet.Rect in step with the row's new position
                                ' and size.
                                ActSelectionSet.Rect = New RectangleF(CX, CY, W, H)

                                ' Only the shape and selection layers are repainted before
                                ' composing; no full background render is started here.
                                PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                                PaintContent(Nothing, .LayerSet.SelectionSet, .DisplaySet)

                                Call MargeLayers()


                                MSP.CNF.CustomColors = ShapeDlg.ColorDialog1.CustomColors
                                MSP.CNF.Save()
                                ' ダイアログがボタンの離しを受けるため、ここで履歴に登録する
                                MSP.HST.AddHistory(SystemMode.DSZ)

                            End If

                        Finally
                            If Not ShapeDlg Is Nothing Then
                                ShapeDlg.Dispose()
                            End If
                        End Try

                    Else
                        ' 図形でなければ、動線の辺に点を追加する
                        Call .AddDousenPoint(e.Location)
                        ' Repaints the line layer so the inserted point is visible before the next
                        ' full render.
                        PaintContent(Nothing, .LayerSet.Dousen, .DisplaySet)
                        Call MargeLayers()
                        .IsAddHistory = True
                    End If

                Case Else
            End Select

        End With


    End Sub

    ''' <summary>
    ''' Handles only the left button. Pointer mode rebuilds the selection, and tool modes create or
    ''' delete at the press point. The grip modes do nothing here, so the existing selection
    ''' survives the press and MouseMove can drag the grip.
    ''' </summary>
    Public Sub MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        With Me

            Dim Ucc As ucDousenzu_Document = sender

            If e.Button = Windows.Forms.MouseButtons.Left Then
                IsMouseDown = True

                Select Case .ActiveControlMode
                    Case ControlMode.Pointer

                        ' Selection holds one item, chosen by priority: legend, then line point,
                        ' then line, then shape. Each probe runs only while nothing has been
                        ' found, so a legend over a shape wins.
                        .ArySelectionSet = {}
                        If .ArySelectionSet.Length = 0 Then Call SelectLegend(e.Location)
                        If .ArySelectionSet.Length = 0 Then Call SelectDousenPoint(e.Location)
                        If .ArySelectionSet.Length = 0 Then Call SelectDousen(e.Location)
                        If .ArySelectionSet.Length = 0 Then Call SelectShape(e.Location)

                        ' Boxes the new selection for the grips and records the press position,
                        ' which MoveDousen reads as the start of the first drag step.
                        Call SetSelectionGripPoints(.ArySelectionSet, .DisplaySet)
                        .DisplaySet.LastMouseMoveLocation = e.Location

                    Case ControlMode.Move

                    Case ControlMode.ZoomIn
                        ' One zoom step in or out around the press point, followed by a full
                        ' render at the new scale.
                        Call .DisplaySet.Zoom(1, e.Location)
                        Call RefreshDousenzu() '再描画

                    Case ControlMode.ZoomOut
                        Call .DisplaySet.Zoom(-1, e.Location)
                        Call RefreshDousenzu() '再描画

                    Case ControlMode.SetScaleX

                        ' The first press of a base line fixes P1, SetEndPoint stores the point,
                        ' and the toggle below sets IsFirstSetted to True. If the button is
                        ' released without moving, the line waits for a second press. That press
                        ' skips SetStartPoint, asks for the length inside SetEndPoint and toggles
                        ' back to False.
                        If .BasePointHor.IsFirstSetted = False Then 'False -> Trueでは、まだ設定されていないと評価される
                            SetStartPoint(e.Location, .BasePointHor)
                        End If

                        SetEndPoint(e.Location, .BasePointHor, BaseType.HOR, True)
                        .BasePointHor.IsFirstSetted = Not .BasePointHor.IsFirstSetted
                        ' Kept as the press position so MouseUp can tell a drag from a plain
                        ' click.
                        .DisplaySet.LastMouseMoveLocation = e.Location

                        PaintContent(Nothing, .LayerSet.BasePoint, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.SetScaleY

                        If .BasePointVer.IsFirstSetted = False Then 'False -> Trueでは、まだ設定されていないと評価される
                            SetStartPoint(e.Location, .BasePointVer)
                        End If

                        SetEndPoint(e.Location, .BasePointVer, BaseType.VER, True)
                        .BasePointVer.IsFirstSetted = Not .BasePointVer.IsFirstSetted
                        .DisplaySet.LastMouseMoveLocation = e.Location

                        PaintContent(Nothing, .LayerSet.BasePoint, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.SetDirection

                    Case ControlMode.AddTextLabel

                    Case ControlMode.DelTextLabel

                    Case ControlMode.SetPrintArea

                    ' 動線
                    Case ControlMode.AddDousen

                        ' Line points start out in screen coordinates; P1 is the raw pixel
                        ' position, and SetDousenPoint converts it.
                        Dim P1 As PointF
                        P1.X = e.Location.X
                        P1.Y = e.Location.Y
                        ' Holding Shift while a line is in progress keeps only the larger of the
                        ' two offsets from the previous point, giving a horizontal or vertical
                        ' segment. With the previous point at (100,100) and a click at (140,110),
                        ' |40| >= |10|, so the point becomes (140,100).
                        If .ActiveDousenID <> "" AndAlso System.Windows.Forms.Control.ModifierKeys = Keys.Shift Then

                            Dim LastPt As PointF = .DisplaySet.LastMouseMoveLocation
                            If Math.Abs(P1.X - LastPt.X) >= Math.Abs(P1.Y - LastPt.Y) Then
                                P1.Y = LastPt.Y
                            Else
                                P1.X = LastPt.X
                            End If

                        End If
                        ' SetDousenPoint returns the screen position of the stored point, snapped
                        ' to a nearby vertex if there is one. Keeping it here makes it the
                        ' reference for the next Shift-constrained click.
                        .DisplaySet.LastMouseMoveLocation = .SetDousenPoint(.ActiveDousenDefineID, P1, System.Windows.Forms.Control.ModifierKeys = Keys.Shift)

                        PaintContent(Nothing, .LayerSet.Dousen, .DisplaySet)

                        Call MargeLayers()

                        .IsAddHistory = True

                    Case ControlMode.DelDousen
                        ' Deletes the whole line that owns the vertex nearest the press within 6
                        ' screen pixels. A press on an edge away from every vertex deletes
                        ' nothing.
                        Call .DelDousen(e.Location)
                        .DisplaySet.LastMouseMoveLocation = e.Location
                        PaintContent(Nothing, .LayerSet.Dousen, .DisplaySet)
                        Call MargeLayers()
                        .IsAddHistory = True

                    Case ControlMode.ShapeRectangle

                        ' Creates the shape at the press point in drawing coordinates and makes it
                        ' the only selection. MouseMove then stretches it between
                        ' DisplaySet.LastMouseMoveCoordinates and the pointer.
                        Dim P1 As PointF = .DisplaySet.GetAbsoluteCoordinates(e.Location, .DisplaySet.Offset, .DisplaySet.Scale)

                        .ActSelectionSet.DR = MSP.DSZ.Shape.AddShape(P1, MSP_Shape.ShapeType.Rectangle)

                        ReDim .ArySelectionSet(0)
                        .ArySelectionSet(0) = .ActSelectionSet

                        .DisplaySet.LastMouseMoveLocation = e.Location
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.ShapeEllipse

                        Dim P2 As PointF = .DisplaySet.GetAbsoluteCoordinates(e.Location, .DisplaySet.Offset, .DisplaySet.Scale)

                        .ActSelectionSet.DR = MSP.DSZ.Shape.AddShape(P2, MSP_Shape.ShapeType.Ellipse)

                        ReDim .ArySelectionSet(0)
                        .ArySelectionSet(0) = .ActSelectionSet

                        .DisplaySet.LastMouseMoveLocation = e.Location
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.ShapeHalfEllipseRectangle

                        Dim P3 As PointF = .DisplaySet.GetAbsoluteCoordinates(e.Location, .DisplaySet.Offset, .DisplaySet.Scale)

                        .ActSelectionSet.DR = MSP.DSZ.Shape.AddShape(P3, MSP_Shape.ShapeType.HalfEllipseRectangle)

                        ReDim .ArySelectionSet(0)
                        .ArySelectionSet(0) = .ActSelectionSet

                        .DisplaySet.LastMouseMoveLocation = e.Location
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.ShapeRoundedRectangle

                        Dim P4 As PointF = .DisplaySet.GetAbsoluteCoordinates(e.Location, .DisplaySet.Offset, .DisplaySet.Scale)

                        .ActSelectionSet.DR = MSP.DSZ.Shape.AddShape(P4, MSP_Shape.ShapeType.RoundedRectangle)

                        ReDim .ArySelectionSet(0)
                        .ArySelectionSet(0) = .ActSelectionSet

                        .DisplaySet.LastMouseMoveLocation = e.Location
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.Text

                    Case ControlMode.SelectionGripRotation

                    Case ControlMode.SelectionGripTopLeft

                    Case ControlMode.SelectionGripTopMid


                    Case ControlMode.SelectionGripTopRight

                    Case ControlMode.SelectionGripMidLeft

                    Case ControlMode.SelectionGripMidMid

                    Case ControlMode.SelectionGripMidRight

                    Case ControlMode.SelectionGripBottomLeft

                    Case ControlMode.SelectionGripBottomMid

                    Case ControlMode.SelectionGripBottomRight

                End Select

                ' Move mode only records where the drag starts; DisplaySet.DragMove does the
                ' panning during MouseMove and MouseUp.
                Select Case .ActiveControlMode
                    Case ControlMode.Move
                        .DisplaySet.LastMouseMoveLocation = e.Location
                    Case Else

                End Select

            End If
        End With
    End Sub


    ''' <summary>
    ''' Drags only while IsMouseDown is True and the left button is held. Otherwise, if something is
    ''' selected, it updates the grip hover mode and the cursor. Each drag step edits rows, repaints
    ''' the affected layers and the selection layer, composes them and refreshes the control.
    ''' </summary>
    Public Sub MouseMove(sender As Object, e As MouseEventArgs)
        With Me

            Dim Ucc As ucDousenzu_Document = sender
            Dim FlagRefresh As Boolean = False '最後に全体を描画するか

            If .IsMouseDown = True AndAlso e.Button = Windows.Forms.MouseButtons.Left Then

                Select Case .ActiveControlMode

                    Case ControlMode.Pointer

                        Dim IsShape As Boolean = False
                        Dim IsDousen As Boolean = False
                        Dim IsDousenPoint As Boolean = False
                        Dim IsLegend As Boolean = False

                        ' SelectionSet is a copy of each array element, but its DR refers to the
                        ' shared DataRow, so the row edits below take effect. Shapes and legends
                        ' are placed absolutely from the press offset, lines move by the step
                        ' since the last event, and points snap to nearby vertices.
                        For Each SelectionSet As DousenzuLayout.SelectionSet In .ArySelectionSet
                            Select Case SelectionSet.Type
                                Case SelectionType.Shape
                                    Call MoveShape(e.Location, SelectionSet.OffsetSize, SelectionSet.DR)
                                    IsShape = True
                                Case SelectionType.Dousen
                                    Call MoveDousen(.DisplaySet.LastMouseMoveLocation, e.Location, SelectionSet.DR)
                                    IsDousen = True
                                Case SelectionType.DousenPoint
                                    Call MoveDousenPoint(e.Location, SelectionSet.DR)
                                    IsDousenPoint = True
                                Case SelectionType.Legend
                                    Call MoveLegend(e.Location, SelectionSet.OffsetSize, SelectionSet.DR)
                                    IsLegend = True
                            End Select
                        Next

                        '選択ハンドルを移動
                        Call SetSelectionGripPoints(.ArySelectionSet, .DisplaySet)
                        ' Recomputed on every step from the kinds of item moved, so a drag that
                        ' moves only a legend leaves the flag False and adds no history.
                        .IsAddHistory = IsShape OrElse IsDousen OrElse IsDousenPoint

                        If IsShape = True Then
                            PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        End If

                        If IsDousen = True Then
                            ' Advances the reference after the incremental line move; without
                            ' this, each event would add the whole distance since the press again.
                            .DisplaySet.LastMouseMoveLocation = e.Location
                            PaintContent(Nothing, .LayerSet.Dousen, .DisplaySet)
                        End If

                        If IsDousenPoint = True Then
                            PaintContent(Nothing, .LayerSet.Dousen, .DisplaySet)
                        End If

                        If IsLegend = True Then
                            PaintContent(Nothing, .LayerSet.Legend, .DisplaySet)
                        End If

                        ' The selection layer is repainted on every step because the grips follow
                        ' the moved items.
                        PaintContent(Nothing, .LayerSet.SelectionSet, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.Move

                    Case ControlMode.ZoomIn, ControlMode.ZoomOut

                    Case ControlMode.SetScaleX
                        ' Only P2 follows the pointer. SetEndPoint gets False here, so no length
                        ' prompt appears during the drag.
                        .DisplaySet.CurrentMouseLocation = e.Location

                        SetEndPoint(e.Location, .BasePointHor, BaseType.HOR, False)

                        PaintContent(Nothing, .LayerSet.BasePoint, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.SetScaleY
                        .DisplaySet.CurrentMouseLocation = e.Location

                        SetEndPoint(e.Location, .BasePointVer, BaseType.VER, False)

                        PaintContent(Nothing, .LayerSet.BasePoint, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.SetDirection

                    Case ControlMode.AddTextLabel

                    Case ControlMode.DelTextLabel

                    Case ControlMode.SetPrintArea

                    Case ControlMode.AddDousen

                    Case ControlMode.DelDousen

                    Case ControlMode.ShapeRectangle

                        Dim P1 As PointF
                        .DisplaySet.CurrentMouseLocation = e.Location

                        P1 = .DisplaySet.GetAbsoluteCoordinates(e.Location, .DisplaySet.Offset, .DisplaySet.Scale)

                        ' Stretches the new shape between the stored start coordinates and the
                        ' current pointer.
                        MSP.DSZ.Shape.SetShape(.ActSelectionSet.DR, .DisplaySet.LastMouseMoveCoordinates, P1)

                        Call SetSelectionGripPoints(.ArySelectionSet, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.SelectionSet, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.ShapeEllipse

                        Dim P2 As PointF
                        .DisplaySet.CurrentMouseLocation = e.Location
                        P2 = .DisplaySet.GetAbsoluteCoordinates(e.Location, .DisplaySet.Offset, .DisplaySet.Scale)

                        MSP.DSZ.Shape.SetShape(.ActSelectionSet.DR, .DisplaySet.LastMouseMoveCoordinates, P2)

                        Call SetSelectionGripPoints(.ArySelectionSet, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.SelectionSet, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.ShapeHalfEllipseRectangle

                        Dim P3 As PointF
                        .DisplaySet.CurrentMouseLocation = e.Location
                        P3 = .DisplaySet.GetAbsoluteCoordinates(e.Location, .DisplaySet.Offset, .DisplaySet.Scale)

                        MSP.DSZ.Shape.SetShape(.ActSelectionSet.DR, .DisplaySet.LastMouseMoveCoordinates, P3)

                        Call SetSelectionGripPoints(.ArySelectionSet, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.SelectionSet, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.ShapeRoundedRectangle

                        Dim P4 As PointF
                        .DisplaySet.CurrentMouseLocation = e.Location
                        P4 = .DisplaySet.GetAbsoluteCoordinates(e.Location, .DisplaySet.Offset, .DisplaySet.Scale)

                        MSP.DSZ.Shape.SetShape(.ActSelectionSet.DR, .DisplaySet.LastMouseMoveCoordinates, P4)

                        Call SetSelectionGripPoints(.ArySelectionSet, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.SelectionSet, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.Text

                    Case ControlMode.SelectionGripRotation

                        ' Every selected shape gets the angle from the grip box centre to the
                        ' pointer.
                        Call RotateGrip(e.Location, .ActiveControlMode, .ArySelectionSet)
                        Call SetSelectionGripPoints(.ArySelectionSet, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.SelectionSet, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.SelectionGripTopRight, ControlMode.SelectionGripTopMid,
                        ControlMode.SelectionGripTopLeft, ControlMode.SelectionGripMidLeft,
                        ControlMode.SelectionGripMidRight, ControlMode.SelectionGripBottomLeft,
                        ControlMode.SelectionGripBottomMid, ControlMode.SelectionGripBottomRight

                        ' Resizes each selected shape by moving the edges that belong to the
                        ' hovered grip.
                        Call MoveGrip(e.Location, .ActiveControlMode, .ArySelectionSet)
                        Call SetSelectionGripPoints(.ArySelectionSet, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.Shape, .DisplaySet)
                        PaintContent(Nothing, .LayerSet.SelectionSet, .DisplaySet)
                        Call MargeLayers()

                    Case ControlMode.SelectionGripMidMid

                End Select

                ' In Move mode the view pans with DisplaySet.DragMove on each drag step.
                Select Case .ActiveControlMode
                    Case ControlMode.Move
                        .DisplaySet.CurrentMouseLocation = e.Location
                        .DisplaySet.DragMove(e.Location)
                    Case Else

                End Select

                ' The control is refreshed after every drag step, so edits and panning show at
                ' once.
                Ucc.Refresh()

            Else

                ' When no drag is running, hovering matters only if something is selected. This
                ' call may switch ActiveControlMode to a grip mode and change the cursor.
                If .ArySelectionSet.Length > 0 Then
                    Call SetSelectionGripControlMode(e.Location, .DisplaySet)
                End If

            End If

            If FlagRefresh = True Then
                FrmMain.StatusStrip1.Refresh()
            End If
        End With

    End Sub


    ''' <summary>
    ''' Ends a left-button gesture. A Pointer drag gets a full background render, the shape tools
    ''' mark history, base lines may ask for a length, and Move finishes the pan. The history check
    ''' sits outside the IsMouseDown test, so a flag raised by MouseDoubleClick is written here as
    ''' well.
    ''' </summary>
    Public Sub MouseUp(sender As Object, e As MouseEventArgs)
        With Me
            Dim Ucc As ucDousenzu_Document = sender

            If .IsMouseDown = True AndAlso e.Button = Windows.Forms.MouseButtons.Left Then

                Select Case .ActiveControlMode
                    Case ControlMode.Pointer
                        ' A full background render replaces the quick single-layer repaints done
                        ' during the drag.
                        Call RefreshDousenzu()

                    Case ControlMode.ShapeRectangle, ControlMode.ShapeEllipse, ControlMode.ShapeHalfEllipseRectangle, ControlMode.ShapeRoundedRectangle
                        .IsAddHistory = True

                    Case ControlMode.SetScaleX

                        ' The drag end first updates P2 without a prompt. If the pointer moved
                        ' since the press, the line is finished right away: SetEndPoint is called
                        ' again with True and asks for the length, because the press already set
                        ' IsFirstSetted to True. The toggle then returns it to False for the next
                        ' line.
                        SetEndPoint(e.Location, .BasePointHor, BaseType.HOR, False)

                        If .DisplaySet.LastMouseMoveLocation <> e.Location Then
                            SetEndPoint(e.Location, .BasePointHor, BaseType.HOR, True)
                            .BasePointHor.IsFirstSetted = Not .BasePointHor.IsFirstSetted
                        End If

                        PaintContent(Nothing, .LayerSet.BasePoint, .DisplaySet)
                        Call MargeLayers()
                        .IsAddHistory = True

                    Case ControlMode.SetScaleY

                        SetEndPoint(e.Location, .BasePointVer, BaseType.VER, False)

                        If .DisplaySet.LastMouseMoveLocation <> e.Location Then
                            SetEndPoint(e.Location, .BasePointVer, BaseType.VER, True)
                            .BasePointVer.IsFirstSetted = Not .BasePointVer.IsFirstSetted
                        End If

                        PaintContent(Nothing, .LayerSet.BasePoint, .DisplaySet)
                        Call MargeLayers()
                        .IsAddHistory = True

                    Case Else

                        Select Case .ActiveControlMode
                            Case ControlMode.Move
                                ' The last pan step is applied at the release point, and then the
                                ' view is rendered in full.
                                .DisplaySet.DragMove(e.Location)
                                Call RefreshDousenzu()
                            Case Else

                        End Select

                End Select

                ' Cleared here so that later moves without a pressed button do not drag.
                .IsMouseDown = False

            End If

            ' History is written once per gesture, on release. The flag is raised by the modes
            ' that change data: adding or deleting lines, adding or moving shapes and lines, and
            ' setting base lines.
            If .IsAddHistory = True Then
                MSP.HST.AddHistory(SystemMode.DSZ)
                .IsAddHistory = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Ctrl+wheel zooms at the pointer, Shift+wheel scrolls horizontally and the plain wheel
    ''' scrolls vertically, one step per 120 units of Delta (-240 gives -2). Afterwards the stored
    ''' mouse positions are rewritten for the new view.
    ''' </summary>
    Public Sub MouseWheel(sender As Object, e As MouseEventArgs)
        With Me

            Dim Ucc As ucDousenzu_Document = sender

            ' DateTime ticks are 100 ns each, so dividing by 10000 gives the milliseconds since
            ' the last recorded wheel event.
            Dim tick As Long = (Now.Ticks - .DisplaySet.LastMouseWheelDate.Ticks) / 10000

            ' The accumulated value resets after a pause longer than
            ' MouseWheelInitializeMillSecond, or when the direction flips: the signs of the new
            ' delta and of the stored value add up to 0 only when they differ. With a stored 0,
            ' the second term is 0/0, which is NaN in floating point, so the sum is not 0 and no
            ' reset happens.
            If tick > .DisplaySet.MouseWheelInitializeMillSecond Then
                .DisplaySet.MouseWheelValue = 0
            ElseIf e.Delta / 120 / Math.Abs(e.Delta / 120) + .DisplaySet.MouseWheelValue / Math.Abs(.DisplaySet.MouseWheelValue) = 0 Then
                .DisplaySet.MouseWheelValue = 0
            End If

            If System.Windows.Forms.Control.ModifierKeys = Keys.Control Then
                ' With Ctrl held, Zoom receives the notch count together with the pointer
                ' position.
                .DisplaySet.MouseWheelValue = e.Delta / 120

                Call .DisplaySet.Zoom(.DisplaySet.MouseWheelValue, e.Location)

            Else
                .DisplaySet.MouseWheelValue = e.Delta / 120

                Call .DisplaySet.WheelMove(.DisplaySet.MouseWheelValue, System.Windows.Forms.Control.ModifierKeys = Keys.Shift)

            End If

            ' Drawing coordinates of the pointer under the new view are (e - Offset) / Scale; for
            ' example, Offset (50,20), Scale 2 and the pointer at (150,120) give (50,50). They are
            ' computed after Zoom or WheelMove so they use the changed Offset and Scale.
            Dim Ratio As Single = 1 / .DisplaySet.Scale
            Dim CoordinatesLocation As New PointF((e.X - .DisplaySet.Offset.X) * Ratio, (e.Y - .DisplaySet.Offset.Y) * Ratio)

            .DisplaySet.LastMouseMoveLocation = e.Location
            .DisplaySet.LastMouseMoveCoordinates = CoordinatesLocation
            .DisplaySet.CurrentMouseLocation = e.Location
            .DisplaySet.CurrentMouseCoordinates = CoordinatesLocation

            ' Within MouseWheelUpdateMillSecond of the last stamped wheel event, only the control
            ' is refreshed; after a longer gap the time stamp is renewed instead.
            If tick < .DisplaySet.MouseWheelUpdateMillSecond Then
                Ucc.Refresh()
            Else
                .DisplaySet.LastMouseWheelDate = Now
            End If

            MSP.ucDSZ_DOC.timUpdate.Enabled = True

        End With
    End Sub

    ''' <summary>
    ''' Builds the grip box as the union of the selected rows' bounds. A line point counts as a box
    ''' of zero size. For example, a shape at (10,20) sized 100 x 50 and a point at (150,40) give
    ''' Min (10,20), Max (150,70) and centre (80,45).
    ''' </summary>
    Public Sub SetSelectionGripPoints(ArySelectSet() As DousenzuLayout.SelectionSet, DisplaySet As DisplaySet)
        Dim X As Single, Y As Single, W As Single, H As Single
        Dim MinX As Single = Single.MaxValue
        Dim MinY As Single = Single.MaxValue
        Dim MaxX As Single = Single.MinValue
        Dim MaxY As Single = Single.MinValue

        Dim CX As Single
        Dim CY As Single

        For Each SelectSet As DousenzuLayout.SelectionSet In ArySelectSet
            Dim DR As DataRow = SelectSet.DR
            ' Each table keeps its bounds in differently named columns, so the row's table name
            ' selects which columns to read.
            Select Case DR.Table.TableName

                Case "Shape"
                    X = CSng(DR.Item("Shape_X"))
                    Y = CSng(DR.Item("Shape_Y"))
                    W = CSng(DR.Item("Shape_Width"))
                    H = CSng(DR.Item("Shape_Height"))

                Case "Text"
                    X = CSng(DR.Item("Text_X"))
                    Y = CSng(DR.Item("Text_Y"))
                    W = CSng(DR.Item("Text_Width"))
                    H = CSng(DR.Item("Text_Height"))

                Case "Dousen"
                    X = CSng(DR.Item("X"))
                    Y = CSng(DR.Item("Y"))
                    W = CSng(DR.Item("Width"))
                    H = CSng(DR.Item("Height"))

                Case "DousenPoint"
                    X = CSng(DR.Item("X"))
                    Y = CSng(DR.Item("Y"))
                    W = 0
                    H = 0

            End Select

            If MinX > X Then
                MinX = X
            End If

            If MinY > Y Then
                MinY = Y
            End If

            If MaxX < X + W Then
                MaxX = X + W
            End If

            If MaxY < Y + H Then
                MaxY = Y + H
            End If

        Next

        ' Centre of the union box. The mid grips and the rotation grip use it, and RotateGrip uses
        ' it as its pivot through MidMid.
        CX = CSng((MinX + MaxX) / 2)
        CY = CSng((MinY + MaxY) / 2)

        '選択ハンドルの表示座標

        ' 回転グリップは GetGripPoints と同じく、上辺中央から画面上 48 ピクセル上（倍率のみで換算）
        Dim RotationGripOffsetDistance As New PointF(0, -48 / DisplaySet.Scale)

        ' At Scale 0.5 the rotation grip is 96 drawing units above MinY; at Scale 2 it is 24.
        SelectGripPoints.Rotation = New PointF(CX, MinY + RotationGripOffsetDistance.Y) '回転グリップ
        SelectGripPoints.TopLeft = New PointF(MinX, MinY) '斜め移動
        SelectGripPoints.TopMid = New PointF(CX, MinY) '縦移動
        SelectGripPoints.TopRight = New PointF(MaxX, MinY) '斜め移動
        SelectGripPoints.MidLeft = New PointF(MinX, CY) '横移動
        SelectGripPoints.MidMid = New PointF(CX, CY) '無効化("-")
        SelectGripPoints.MidRight = New PointF(MaxX, CY) '横移動
        SelectGripPoints.BottomLeft = New PointF(MinX, MaxY) '斜め移動
        SelectGripPoints.BottomMid = New PointF(CX, MaxY) '縦移動
        SelectGripPoints.BottomRight = New PointF(MaxX, MaxY) '斜め移動
    End Sub

    ''' <summary>
    ''' Sets ActiveControlMode from the grip under the pointer. Grips are tested in a fixed order
    ''' and the first one within GripRange wins, so the rotation grip beats an overlapping corner.
    ''' When the box has collapsed so that TopLeft equals BottomLeft, as with a single selected line
    ''' point, grip handling is skipped and LastControlMode returns. A hit on MidMid keeps whatever
    ''' mode is active.
    ''' </summary>
    Public Sub SetSelectionGripControlMode(Location As PointF, DisplaySet As DisplaySet)

        Dim RelativePtFromLocation As PointF

        With Me

            If .SelectGripPoints.TopLeft.X = .SelectGripPoints.BottomLeft.X _
              AndAlso .SelectGripPoints.TopLeft.Y = .SelectGripPoints.BottomLeft.Y Then

                .ActiveControlMode = .LastControlMode
            Else

                ' Grip positions are in drawing coordinates, so the pointer is converted before
                ' the distance tests.
                RelativePtFromLocation = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

                If Math.Sqrt((.SelectGripPoints.Rotation.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.Rotation.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripRotation

                ElseIf Math.Sqrt((.SelectGripPoints.TopLeft.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.TopLeft.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripTopLeft

                ElseIf Math.Sqrt((.SelectGripPoints.TopMid.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.TopMid.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripTopMid

                ElseIf Math.Sqrt((.SelectGripPoints.TopRight.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.TopRight.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripTopRight

                ElseIf Math.Sqrt((.SelectGripPoints.MidLeft.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.MidLeft.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripMidLeft

                ElseIf Math.Sqrt((.SelectGripPoints.MidMid.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.MidMid.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    '無効化("-")

                ElseIf Math.Sqrt((.SelectGripPoints.MidRight.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.MidRight.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripMidRight

                ElseIf Math.Sqrt((.SelectGripPoints.BottomLeft.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.BottomLeft.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripBottomLeft

                ElseIf Math.Sqrt((.SelectGripPoints.BottomMid.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.BottomMid.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripBottomMid

                ElseIf Math.Sqrt((.SelectGripPoints.BottomRight.X - RelativePtFromLocation.X) ^ 2 + (.SelectGripPoints.BottomRight.Y - RelativePtFromLocation.Y) ^ 2) <= .GripRange Then
                    .ActiveControlMode = ControlMode.SelectionGripBottomRight

                Else
                    .ActiveControlMode = .LastControlMode
                End If

            End If

            Call SetCursor(MSP.ucDSZ_DOC)

        End With

    End Sub

    ''' <summary>
    ''' Moves the grip box so its top-left corner lands at Offset. W is not a width but the X of the
    ''' right edge: Offset.X plus the current distance from TopLeft to TopRight. MidX is halfway
    ''' between TX and that edge.
    ''' </summary>
    Public Sub SetSelectionGripLocation(Offset As PointF, ArySelectSet() As DousenzuLayout.SelectionSet, DisplaySet As DisplaySet)
        Dim TX As Single = Offset.X
        Dim TY As Single = Offset.Y
        Dim W As Single = Offset.X + SelectGripPoints.TopRight.X - SelectGripPoints.TopLeft.X
        Dim H As Single = Offset.Y + SelectGripPoints.TopRight.Y - SelectGripPoints.TopLeft.Y

        Dim MidX As Single = (TX + W) / 2
        Dim MidY As Single = (TY + H) / 2

        SelectGripPoints.Rotation = New PointF(MidX, TY + Offset.Y) '回転グリップ
        SelectGripPoints.TopLeft = New PointF(TX, TY) '斜め移動
        SelectGripPoints.TopMid = New PointF(MidX, TY) '縦移動
        SelectGripPoints.TopRight = New PointF(W, TY) '斜め移動
        SelectGripPoints.MidLeft = New PointF(TX, MidY) '横移動
        SelectGripPoints.MidMid = New PointF(MidX, MidY) '無効化("-")
        SelectGripPoints.MidRight = New PointF(W, MidY) '横移動
        SelectGripPoints.BottomLeft = New PointF(TX, H) '斜め移動
        SelectGripPoints.BottomMid = New PointF(MidX, H) '縦移動
        SelectGripPoints.BottomRight = New PointF(W, H) '斜め移動

    End Sub

    ''' <summary>
    ''' Starts a full render of every layer on bgwPaint. While a run is busy, the call only requests
    ''' cancellation and pumps messages; the cancelled run's completion calls RefreshDousenzu again,
    ''' so the latest view is rendered once the old run stops. Nothing happens while the main window
    ''' is closing or no image set is loaded.
    ''' </summary>
    Public Sub RefreshDousenzu()
        With Me

            If MSP.IsCloseMainWindow = True OrElse IsNothing(.FloorImgSet) = True Then


            ElseIf bgwPaint.IsBusy = True Then
                bgwPaint.CancelAsync()
                System.Windows.Forms.Application.DoEvents()

            Else

                ' Snapshots the view into ImageOffset, ImageScale and ImageSize. Layer images are
                ' built with this snapshot and MargeLayers maps them back with it, so a pan or
                ' zoom during rendering does not mix two transforms.
                .DisplaySet.ImageOffset = .DisplaySet.Offset
                .DisplaySet.ImageScale = .DisplaySet.Scale
                .DisplaySet.ImageSize = .DisplaySet.Size

                bgwPaint.RunWorkerAsync(.DisplaySet)

            End If

        End With
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and paints each content layer through PaintContent under
    ''' LayerLock. PaintContent skips layers once cancellation has been requested. The layer images
    ''' are the result, and MargeLayers composes them later. A snapshot with zero width or height
    ''' ends the run at once.
    ''' </summary>
    Private Sub bgwPaint_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        With Me

            Dim bgw As BackgroundWorker = CType(sender, BackgroundWorker)
            Dim DisplaySet As DisplaySet = e.Argument

            If DisplaySet.ImageSize.Width = 0 Then Exit Sub
            If DisplaySet.ImageSize.Height = 0 Then Exit Sub

            Dim W As Integer = DisplaySet.ImageSize.Width
            Dim H As Integer = DisplaySet.ImageSize.Height

            If W = 0 Then Exit Sub
            If H = 0 Then Exit Sub

            Dim _IMG As Bitmap = Nothing
            Dim _Gr As Graphics = Nothing

            Try
                _IMG = New Bitmap(W, H)
                _Gr = Graphics.FromImage(_IMG)
                _Gr.Clear(Color.White)
                _Gr.TranslateTransform(.DisplaySet.ImageOffset.X, .DisplaySet.ImageOffset.Y)
                _Gr.ScaleTransform(.DisplaySet.ImageScale, .DisplaySet.ImageScale)

                ' Cancellation is checked before and after the layer loop. Setting e.Cancel makes
                ' the completion handler restart the render instead of composing.
                If bgw.CancellationPending = True Then
                    e.Cancel = True
                Else
                    e.Cancel = False
                End If

                For Each LayerItem As LayerItemBase In .LayerSet.GetArrayContentItems
                    Call PaintContent(bgw, LayerItem, .DisplaySet)
                Next
                If bgw.CancellationPending = True Then e.Cancel = True

            Catch ex As Exception
                ' Any failure here is passed on as the run's error, so RunWorkerCompleted neither
                ' merges partial layers nor calls RefreshDousenzu again.
                System.GC.Collect()
                Throw
            Finally

                ' The bitmap is disposed here.
                If IsNothing(_IMG) = False Then
                    _IMG.Dispose()
                    _IMG = Nothing
                End If

                If IsNothing(_Gr) = False Then
                    _Gr.Dispose()
                    _Gr = Nothing
                End If

            End Try

        End With
    End Sub

    Private Sub bgwPaint_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        '状況報告が行われた時の処理
    End Sub

    Private Sub bgwPaint_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        With Me
            ' A cancelled run paints again.
            If IsNothing(e.Error) = False Then
                ' A failed run is left as it is, so a fault that repeats does not paint forever.
            ElseIf e.Cancelled = True Then
                Call RefreshDousenzu()

            Else
                ' A run that finished normally has its freshly painted layers composed into IMG,
                ' and the document control is refreshed.
                Call MargeLayers()
            End If

        End With
    End Sub


    ''' <summary>
    ''' Composes the layer images into a new IMG at DisplaySet.Size: the content layers first, with
    ''' the legend layer appended after them. LayerLock is held so the worker cannot replace a layer
    ''' image in the middle of the compose. A missing or zero view size leaves IMG as it was.
    ''' </summary>
    Public Sub MargeLayers()

        With Me

            If IsNothing(.DisplaySet) = True Then
                Exit Sub

            ElseIf .DisplaySet.Size.Width = 0 Then
                Exit Sub

            ElseIf .DisplaySet.Size.Height = 0 Then
                Exit Sub

            End If

            If IsNothing(.IMG) = False Then
                .IMG.Dispose()
                .IMG = Nothing
            End If

            .IMG = New Bitmap(.DisplaySet.Size.Width, .DisplaySet.Size.Height)
            Dim GR As Graphics = Graphics.FromImage(.IMG)
            ' Maps the snapshot's screen corners back to drawing coordinates with the transform
            ' the layers were painted with, not the current one.
            Dim OrgPos As PointF = .DisplaySet.GetAbsoluteCoordinates(New Point(0, 0), .DisplaySet.ImageOffset, .DisplaySet.ImageScale)
            Dim OrgEndPos As PointF = .DisplaySet.GetAbsoluteCoordinates(New Point(.DisplaySet.ImageSize.Width, .DisplaySet.ImageSize.Height), .DisplaySet.ImageOffset, .DisplaySet.ImageScale)

            .ImgCoordinatesRect = New RectangleF(OrgPos.X, OrgPos.Y, OrgEndPos.X - OrgPos.X, OrgEndPos.Y - OrgPos.Y)

            Dim aryLayerItem() As LayerItemBase
            aryLayerItem = .LayerSet.GetArrayContentItems
            ' ReDim Preserve adds one slot after the content layers, which is then filled with the
            ' legend layer.
            ReDim Preserve aryLayerItem(aryLayerItem.Length)
            aryLayerItem(aryLayerItem.Length - 1) = .LayerSet.Legend
            SyncLock LayerLock
                Call .LayerSet.MargeImage(GR, aryLayerItem)
            End SyncLock

            GR.Dispose()
            GR = Nothing

            .IsPainting = False

            ucDSZ_DOC.Refresh()

        End With

    End Sub

    Public Sub Paint(ByVal gr As Graphics, ImgSet As clsImageSet)
        With Me
            ' Draws the image set's bitmap unscaled at the set's own location, when it has one.
            If IsNothing(ImgSet.IMG) = False Then
                gr.DrawImage(ImgSet.IMG, ImgSet.Location)
            End If
        End With
    End Sub

    Public Sub Paint(gr As Graphics, IMG As Bitmap, dstRect As Rectangle)

    End Sub

    ''' <summary>
    ''' Repaints one layer: a new image at the snapshot ImageSize, its graphics, the view transform,
    ''' the paint and the disposal, all under LayerLock so MargeLayers does not read a half-drawn
    ''' image. A worker passes itself and is skipped once cancellation is pending; callers that pass
    ''' Nothing are not skipped.
    ''' </summary>
    Public Sub PaintContent(bgw As BackgroundWorker, ByRef Ly As LayerItemBase, DisplaySet As DisplaySet)

        If IsNothing(bgw) = False AndAlso bgw.CancellationPending = True Then
            Exit Sub
        End If

        SyncLock LayerLock
            Ly.NewImage(DisplaySet.ImageSize.Width, DisplaySet.ImageSize.Height)
            Dim gr As Graphics = Ly.GetGraphics

            Ly.SetTransform(gr, DisplaySet)

            Ly.Paint(bgw, gr, DisplaySet)

            Ly.DisposeGraphics(gr)
        End SyncLock

    End Sub
    ''' <summary>
    ''' Shared by PaintContent and MargeLayers, because the background render and the interactive
    ''' edits both write layer images.
    ''' </summary>
    Private ReadOnly LayerLock As New Object

    ''' <summary>
    ''' 描画 - 現在のイメージの表示位置、大きさを計算する関数
    ''' </summary>
    Public Function GetPaintDisplayImageRect() As System.Drawing.Rectangle
        ' Scales the last rendered image to the current zoom and places it under the current
        ' offset, so it can be shown until a new render arrives. With LastImageScale 1, Scale 2,
        ' LastImageOffset (100,40), Offset (30,10) and an 800 x 600 image, Ratio is 2 and the
        ' result is (-170,-70) sized 1600 x 1200.
        Dim Ratio As Single = DisplaySet.Scale / DisplaySet.LastImageScale
        Dim Ret As System.Drawing.Rectangle
        With Me
            Ret.X = CInt(DisplaySet.Offset.X - DisplaySet.LastImageOffset.X * Ratio)
            Ret.Y = CInt(DisplaySet.Offset.Y - DisplaySet.LastImageOffset.Y * Ratio)
            Ret.Width = CInt(DisplaySet.LastImageSize.Width * Ratio)
            Ret.Height = CInt(DisplaySet.LastImageSize.Height * Ratio)
        End With
        Return Ret
    End Function

    ''' <summary>
    ''' Applies the current view transform to gr. With the default prepend order of GDI+, the scale
    ''' acts before the translation, so a drawing point p lands at Offset + p × Scale: (10,10) with
    ''' Offset (50,20) and Scale 2 goes to (70,40).
    ''' </summary>
    Public Sub Paint_CurrentAction(gr As Graphics)
        With Me

            Call gr.TranslateTransform(DisplaySet.Offset.X, DisplaySet.Offset.Y)
            Call gr.ScaleTransform(DisplaySet.Scale, DisplaySet.Scale)

        End With
    End Sub

    ''' <summary>
    ''' Renders the print layer set at DisplaySet.ImageSize, merges it and draws it at the top left
    ''' of ResultRect. The merged image is scaled by the smaller of the width and height ratios so
    ''' its proportions hold: a 1000 x 500 image in an 800 x 800 rectangle uses 0.8 and becomes 800
    ''' x 400. The print layers' images are released at the end.
    ''' </summary>
    Public Sub PrintPaint(gr As Graphics, LayerSet As LayerSetItem_Dousenzu, DisplaySet As DisplaySet, ResultRect As Rectangle, imgResolution As Single)

        Dim aryLayerItem() As LayerItemBase = LayerSet.GetArrayContentItems_forPrint

        For Each LayerItem As LayerItemBase In aryLayerItem
            Call Me.PaintContent(Nothing, LayerItem, DisplaySet)
        Next

        Dim W As Integer = DisplaySet.ImageSize.Width
        Dim H As Integer = DisplaySet.ImageSize.Height

        Dim MargedImg As Bitmap = LayerSet.GetMargeImage(aryLayerItem, W, H)
        If IsNothing(MargedImg) = False Then

            Dim Ratio As Single
            If (ResultRect.Width / W) <= (ResultRect.Height / H) Then
                Ratio = CSng(ResultRect.Width / W)
            Else
                Ratio = CSng(ResultRect.Height / H)
            End If

            '描画時の多角形計算をしないため描画倍率計算。
            gr.DrawImage(MargedImg, ResultRect.X, ResultRect.Y, W * Ratio, H * Ratio)

            MargedImg.Dispose()
            MargedImg = Nothing

        End If

        For Each LayerItem As LayerItemBase In aryLayerItem
            LayerItem.DisposeImage()
        Next

    End Sub

    Public Function GetResolution() As Resolution
        With MSP.DSZ.BaseScale

            If .BaseHor1X = .DefaultBasePoint.X OrElse .BaseHor1Y = .DefaultBasePoint.Y _
                OrElse .BaseHor2X = .DefaultBasePoint.X OrElse .BaseHor2Y = .DefaultBasePoint.Y Then
                Dim rtn As Resolution

                rtn.HOR = -1
                rtn.VER = -1

                Return rtn
            End If

            Dim Bx1 As Single = .BaseHor1X
            Dim Bx2 As Single = .BaseHor2X
            Dim Hor_mm As Single = CSng(.BaseHorDistance / 1000)
            Dim Hor_F As Single = .BaseHorFixRate

            Dim By1 As Single = .BaseVer1Y
            Dim By2 As Single = .BaseVer2Y
            Dim Ver_mm As Single = CSng(.BaseVerDistance / 1000)
            Dim Ver_F As Single = .BaseVerFixRate

            Dim R As Resolution
            R.HOR = Hor_mm / (Math.Abs(Bx2 - Bx1) / Hor_F)
            R.VER = Ver_mm / (Math.Abs(By2 - By1) / Ver_F)

            Return R
        End With
    End Function

    ''' <summary>
    ''' Straight-line length in metres, scaling each axis by its own resolution before combining
    ''' them: steps of 300 and 400 units at (0.02, 0.01) give 6 m and 4 m, about 7.21 m in total.
    ''' </summary>
    Public Function GetBottomDistance(srcX As Single, srcY As Single, tgtX As Single, tgtY As Single, Resolution As Resolution) As Single
        Dim Dx As Single = GetHorizontalDistance(srcX, tgtX, Resolution.HOR)
        Dim Dy As Single = GetVerticalDistance(srcY, tgtY, Resolution.VER)

        Return Math.Sqrt((Dx ^ 2 + Dy ^ 2))
    End Function

    ''' <summary>
    ''' The result is signed: positive when tgtX lies to the right of srcX. MoveGrip also uses this
    ''' function for heights, passing the vertical resolution.
    ''' </summary>
    Public Function GetHorizontalDistance(srcX As Single, tgtX As Single, Resolusion_Hor As Single) As Single
        GetHorizontalDistance = (tgtX - srcX) * Resolusion_Hor
    End Function

    Public Function GetVerticalDistance(srcY As Single, tgtY As Single, Resolusion_Ver As Single) As Single
        GetVerticalDistance = (tgtY - srcY) * Resolusion_Ver
    End Function

    ''' <summary>
    ''' Turns millimetres back into drawing units: 8000 mm at 0.02 m per unit gives 8 / 0.02 = 400
    ''' units.
    ''' </summary>
    Public Function GetHorizontalPixel(X_mm As Single, Resolusion_Hor As Single) As Single

        Return (X_mm / 1000) / Resolusion_Hor

    End Function

    Public Function GetVerticalPixel(Y_mm As Single, Resolusion_Ver As Single) As Single

        Return (Y_mm / 1000) * Resolusion_Ver

    End Function

    ''' <summary>
    ''' Choosing a line type also clears ActiveDousenID, so the next AddDousen click starts a new
    ''' line of that type instead of extending the previous one.
    ''' </summary>
    Public Sub SetDousenDefineID(DousenDefineID As String)
        ActiveDousenDefineID = DousenDefineID
        ActiveDousenID = ""
    End Sub

    ''' <summary>
    ''' True when no line is active or the active ID is no longer a key of DT_Dousen, for example
    ''' after that line was deleted. DataRowCollection.Find needs the table to have a primary key.
    ''' </summary>
    Public Function IsNewDousen() As Boolean
        Dim Ret As Boolean = False
        Dim DT_Dousen = MSP.DSZ.Dousen.DT_Dousen

        If ActiveDousenID = "" OrElse IsNothing(DT_Dousen.Rows.Find(ActiveDousenID)) Then
            Return True
        ElseIf DT_Dousen.Rows.Count > 0 AndAlso
            IsNothing(DT_Dousen.Rows.Find(ActiveDousenID)) = True Then

            Return True
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Adds an empty line row with a fresh ID from MSP.DSZ.Dousen and the given type, and makes it
    ''' the active line that later points are added to.
    ''' </summary>
    Public Sub NewDousen(DousenDefineID As String)
        Dim DT_Dousen As DataTable = MSP.DSZ.Dousen.DT_Dousen
        Dim DR_Dousen As DataRow
        Dim NewID As String = MSP.DSZ.Dousen.GetNewDousenID

        DR_Dousen = DT_Dousen.NewRow
        DR_Dousen("ID") = NewID
        DR_Dousen("DefineID") = DousenDefineID
        DT_Dousen.Rows.Add(DR_Dousen)
        ActiveDousenID = NewID
    End Sub

    ''' <summary>
    ''' Adds a point at the screen position Location to the active line, creating the line first
    ''' when needed. The position snaps to the nearest existing vertex within 6 screen pixels, so
    ''' lines can share vertices; otherwise the raw drawing position is used. The stored point is
    ''' returned in screen coordinates. Without an image set, the input comes back unchanged and
    ''' nothing is added.
    ''' </summary>
    Public Function SetDousenPoint(DefineID As String, Location As PointF, IsShiftKey As Boolean) As PointF
        If IsNothing(FloorImgSet) = True Then
            Return Location
        Else

            Dim NewLocation As PointF
            Dim DousenID As String = Nothing

            If IsNewDousen() = True Then
                Call NewDousen(DefineID)
            End If

            Dim PT As PointF = Location

            Dim NearestPtDR As DataRow = Nothing
            NewLocation = GetNearDousenAbsLocation(PT, DousenID, NearestPtDR, Nothing)
            ' Passes -1 as the insert index, while the double-click path passes the index of an
            ' edge's higher endpoint.
            Call MSP.DSZ.Dousen.AddDousenPoint(ActiveDousenID, -1, NewLocation)

            Return Me.DisplaySet.GetRelationalLocation(NewLocation, DisplaySet.Offset, DisplaySet.Scale)
        End If
    End Function

    ''' <summary>
    ''' Removes the line that owns the vertex nearest to Location within 6 screen pixels.
    ''' </summary>
    Public Sub DelDousen(Location As Point)
        With Me

            If IsNothing(.FloorImgSet) = True Then
                Exit Sub
            Else

                Dim DousenID As String = Nothing
                Dim NewLocation As PointF = GetNearDousenAbsLocation(Location, DousenID, Nothing, Nothing)

                ' DousenID stays Nothing when no vertex is in range, and in Visual Basic Nothing
                ' compares equal to "", so nothing is removed in that case.
                If DousenID <> "" Then
                    MSP.DSZ.Dousen.RemoveDousen(DousenID)
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes the single vertex nearest to Location within 6 screen pixels from its line. PointDR
    ''' stays Nothing when no vertex is in range.
    ''' </summary>
    Public Sub DelDousenPoint(Location As Point)
        With Me

            If IsNothing(.FloorImgSet) = True Then
                Exit Sub
            Else

                Dim DousenID As String = Nothing
                Dim PointDR As DataRow = Nothing
                Call GetNearDousenAbsLocation(Location, DousenID, PointDR, Nothing)

                If IsNothing(PointDR) = False Then
                    Dim ID As String = PointDR.Item("ID").ToString
                    MSP.DSZ.Dousen.DeletedousenPoint(DousenID, ID)
                End If


            End If
        End With

    End Sub

    '動線点の追加（マウスダブル／ミドルクリック）
    Public Sub AddDousenPoint(Location As PointF)
        ' Finds the line edge nearest to Location within 8 drawing units, across all lines, and
        ' inserts a point there. Points are read in descending Index, and the loop walks from the
        ' lowest index upward, pairing each point with the next higher one, so DR_Point ends up as
        ' the higher endpoint. With points at Index 0, 1 and 2, a click on the edge between 1 and
        ' 2 inserts at Index 2, between them. A negative CheckOnLine result counts as no hit.
        With Me

            If IsNothing(.FloorImgSet) = True Then
                Exit Sub
            Else

                Dim DT_Dousen As DataTable
                Dim DR_Dousens() As DataRow
                Dim DR_Dousen As DataRow
                Dim DR_Points() As DataRow

                Dim DousenID As String
                Dim DT_Point As DataTable
                Dim DR_Point As DataRow

                Dim PtF_1 As New PointF
                Dim PtF_2 As New PointF
                Dim Distance As Single

                DT_Dousen = MSP.DSZ.Dousen.DT_Dousen
                ' Lines are ordered by descending ID. Because the comparison is strict, the first
                ' line found at a given distance keeps the hit.
                DR_Dousens = DT_Dousen.Select("", "[ID] DESC")

                Dim AbsPt As System.Drawing.PointF = .DisplaySet.GetAbsoluteCoordinates(Location, .DisplaySet.Offset, .DisplaySet.Scale)

                Dim ResultDousenID As String = Nothing
                Dim ResultInsertIndex As Integer = -1
                Dim MinDistance As Single = Single.MaxValue

                For DSZIdx As Integer = 0 To DR_Dousens.Length - 1
                    DR_Dousen = DR_Dousens(DSZIdx)
                    DousenID = DR_Dousen.Item("ID")
                    DT_Point = MSP.DSZ.Dousen.DT_Point
                    DR_Points = DT_Point.Select("[DousenID] = '" & DousenID & "'", "[Index] DESC")

                    For PTIdx As Integer = DR_Points.Length - 1 To 1 Step -1
                        DR_Point = DR_Points(PTIdx)
                        With PtF_1
                            .X = CSng(DR_Point.Item("X"))
                            .Y = CSng(DR_Point.Item("Y"))
                        End With

                        DR_Point = DR_Points(PTIdx - 1)
                        With PtF_2
                            .X = CSng(DR_Point.Item("X"))
                            .Y = CSng(DR_Point.Item("Y"))
                        End With

                        Distance = CheckLine.CheckOnLine(PtF_1.X, PtF_1.Y, PtF_2.X, PtF_2.Y, AbsPt.X, AbsPt.Y, 8)
                        If Distance >= 0 AndAlso MinDistance > Distance Then
                            MinDistance = Distance
                            ResultDousenID = DousenID
                            ' 辺の後ろ側の点（Index の大きい方）の位置に挿入する
                            ResultInsertIndex = DR_Point.Item("Index")
                        End If

                    Next

                Next

                If IsNothing(ResultDousenID) = False AndAlso ResultInsertIndex <> -1 Then
                    AddDousenPoint(Location, ResultDousenID, ResultInsertIndex)
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' Inserts at InsertIndex of DousenID. The point goes onto the nearest existing vertex within 6
    ''' screen pixels when there is one, and that vertex may belong to another line; otherwise it
    ''' goes at the raw drawing position.
    ''' </summary>
    Public Sub AddDousenPoint(Location As PointF, DousenID As String, InsertIndex As Integer)
        With Me

            If IsNothing(DousenID) = True OrElse IsNothing(.FloorImgSet) = True Then
                Exit Sub
            Else

                Dim NewLocation As PointF
                Dim NearDousenID As String = Nothing

                Dim NearestPtDR As DataRow = Nothing
                NewLocation = GetNearDousenAbsLocation(Location, NearDousenID, NearestPtDR, Nothing)

                MSP.DSZ.Dousen.AddDousenPoint(DousenID, InsertIndex, NewLocation)

            End If
        End With

    End Sub

    '最寄りの動線を取得
    Public Function GetDR_Dousen_Nearest(Location As PointF, MaxRange As Single, ByRef ResultDousenID As String, ByRef ResultPointDR As DataRow, ByRef ResultPointDistanceRate As Single) As DataRow
        If IsNothing(FloorImgSet) = True Then
            Return Nothing
        End If

        ' Returns the line whose edge is nearest to Location within MaxRange drawing units, and
        ' reports its ID and the higher-index endpoint of that edge through the ByRef arguments.
        ' When nothing is in range, the ByRef ID and row keep their incoming values. Lines are
        ' scanned in descending ID, and the strict comparison keeps the first of equal distances.
        Dim DR_Dousens() As DataRow = MSP.DSZ.Dousen.DT_Dousen.Select("", "[ID] DESC")
        Dim DT_Point As DataTable = MSP.DSZ.Dousen.DT_Point
        Dim DousenID As String
        Dim PtF_1 As New PointF
        Dim PtF_2 As New PointF
        Dim DR_Point As DataRow

        Dim AbsPt As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)
        Dim ResultNearestDR As DataRow = Nothing

        ResultPointDistanceRate = 0
        Dim MinDistance As Single = Single.MaxValue

        Dim Distance As Single '検知座標軸から動線辺までの距離
        For Each DR_Dousen In DR_Dousens
            DousenID = DR_Dousen.Item("ID")
            Dim DR_Points() As DataRow = DT_Point.Select("[DousenID] = '" & DousenID & "'", "[Index] DESC")

            For PointIndex As Integer = (DR_Points.Length - 1) To 1 Step -1
                DR_Point = DR_Points(PointIndex)
                With PtF_1
                    .X = CSng(DR_Point.Item("X"))
                    .Y = CSng(DR_Point.Item("Y"))
                End With

                DR_Point = DR_Points(PointIndex - 1)
                With PtF_2
                    .X = CSng(DR_Point.Item("X"))
                    .Y = CSng(DR_Point.Item("Y"))
                End With

                Distance = CheckLine.CheckOnLine(PtF_1.X, PtF_1.Y, PtF_2.X, PtF_2.Y, AbsPt.X, AbsPt.Y, MaxRange)
                If Distance >= 0 AndAlso Distance <= MaxRange AndAlso MinDistance > Distance Then

                    MinDistance = Distance
                    ResultNearestDR = DR_Dousen
                    ResultDousenID = DousenID
                    ResultPointDR = DR_Point

                    ' ResultPointDistanceRate is the distance to the higher-index endpoint divided
                    ' by the sum of the distances to both ends. On an edge from (0,0) to (10,0), a
                    ' point at (2,0) gives 8 / (8 + 2) = 0.8; the rate nears 1 at the lower-index
                    ' end and 0 at the higher one.
                    Dim Distance3 As Single = CSng(Math.Sqrt((PtF_2.X - PtF_1.X) ^ 2 + (PtF_2.Y - PtF_1.Y) ^ 2))
                    Dim Distance1 As Single = CSng(Math.Sqrt((AbsPt.X - PtF_2.X) ^ 2 + (AbsPt.Y - PtF_2.Y) ^ 2))
                    Dim Distance2 As Single = CSng(Math.Sqrt((AbsPt.X - PtF_1.X) ^ 2 + (AbsPt.Y - PtF_1.Y) ^ 2))

                    Dim AllDis As Single = Distance1 + Distance2

                    If AllDis = 0 Then
                        ResultPointDistanceRate = 0
                    Else
                        ResultPointDistanceRate = Distance1 / AllDis
                    End If

                End If

            Next

        Next

        Return ResultNearestDR
    End Function

    ''' <summary>
    ''' Snaps a screen position to the nearest line vertex within 6 screen pixels, which is 6 /
    ''' Scale drawing units (3 at Scale 2). DataTable.Select first narrows the search to a square
    ''' window of that half-width, and then the Euclidean nearest point inside it wins.
    ''' ExclusionPointID keeps a dragged vertex from snapping to itself. With no vertex found, the
    ''' raw drawing position is returned and the ByRef results keep their incoming values. Without
    ''' an image set, Return Nothing yields the default PointF (0,0).
    ''' </summary>
    Public Function GetNearDousenAbsLocation(Location As PointF, ByRef ResultDousenID As String, ByRef DR_NearestPoint As DataRow, ExclusionPointID As String) As PointF
        If IsNothing(FloorImgSet) = True Then
            Return Nothing
        End If

        Dim DR_Dousens() As DataRow = MSP.DSZ.Dousen.DT_Dousen.Select("", "[ID] DESC")
        Dim DT_Point As DataTable = MSP.DSZ.Dousen.DT_Point
        Dim DousenID As String
        Dim PointID As String

        Dim DR_Point As DataRow
        Dim WHERE As String

        Dim PtF_1 As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)
        Dim ResultPtF As New PointF
        ResultPtF.X = PtF_1.X
        ResultPtF.Y = PtF_1.Y

        Dim MaxRange As Single = 6 / DisplaySet.Scale

        Dim Distance As Single
        Dim MinDistance As Single = Single.MaxValue '最小の動線角と座標軸の距離
        Dim PointX As Single
        Dim PointY As Single

        For DSZIdx As Integer = 0 To DR_Dousens.Length - 1
            DousenID = DR_Dousens(DSZIdx).Item("ID")

            ' The square window lets DataTable.Select drop distant points before any square root
            ' is taken.
            WHERE = "[DousenID] = '" & DousenID & "' AND [X] >= " & PtF_1.X - MaxRange & " AND [X] <= " & PtF_1.X + MaxRange &
                    " AND [Y] >= " & PtF_1.Y - MaxRange & " AND [Y] <= " & PtF_1.Y + MaxRange

            For Each DR_Point In DT_Point.Select(WHERE)

                PointID = DR_Point.Item("ID").ToString
                If ExclusionPointID <> PointID Then
                    With ResultPtF
                        PointX = CSng(DR_Point.Item("X"))
                        PointY = CSng(DR_Point.Item("Y"))
                        Distance = CSng(Math.Sqrt((PointX - PtF_1.X) ^ 2 + (PointY - PtF_1.Y) ^ 2))
                        If MinDistance > Distance Then
                            .X = PointX
                            .Y = PointY
                            MinDistance = Distance
                            ResultDousenID = DousenID
                            DR_NearestPoint = DR_Point
                        End If
                    End With
                End If
            Next

        Next

        Return ResultPtF
    End Function

    '動線を移動(クリック＋ドラッグ)
    Public Sub MoveDousen(LastLocation As PointF, MoveLocation As PointF, ByRef DR_Dousen As DataRow)
        ' Moves every point of the line by the pointer's step since LastLocation, converted to
        ' drawing units, then has SetDousenRect recompute the line's bounds. Because the move is
        ' incremental, the caller must advance LastLocation after each call, as MouseMove does.
        If IsNothing(DR_Dousen) = False AndAlso IsNothing(FloorImgSet) = False Then

            Dim AbsLastPt As PointF = DisplaySet.GetAbsoluteCoordinates(LastLocation, DisplaySet.Offset, DisplaySet.Scale)
            Dim AbsMovePt As PointF = DisplaySet.GetAbsoluteCoordinates(MoveLocation, DisplaySet.Offset, DisplaySet.Scale)
            Dim MoveVector As PointF

            MoveVector.X = AbsMovePt.X - AbsLastPt.X
            MoveVector.Y = AbsMovePt.Y - AbsLastPt.Y

            Dim DousenID As String = DR_Dousen.Item("ID").ToString
            Dim DR_Points() As DataRow = MSP.DSZ.Dousen.DT_Point.Select("[DousenID] = '" & DousenID & "'")

            For Each DR_Point In DR_Points
                ' Val reads the stored coordinate from its text form as a number before the step
                ' is added.
                DR_Point.Item("X") = Val(DR_Point.Item("X").ToString) + MoveVector.X
                DR_Point.Item("Y") = Val(DR_Point.Item("Y").ToString) + MoveVector.Y
            Next

            MSP.DSZ.Dousen.SetDousenRect(DousenID)

        End If

    End Sub

    ''' <summary>
    ''' Moves one vertex to the pointer, snapped to any other vertex within 6 screen pixels (its own
    ''' ID is excluded), then recomputes the bounds of its line.
    ''' </summary>
    Public Sub MoveDousenPoint(Location As PointF, ByRef DR_Point As DataRow)
        If IsNothing(DR_Point) = False AndAlso IsNothing(FloorImgSet) = False Then

            Dim ID As String = DR_Point.Item("ID").ToString
            Dim NewLocation As PointF
            Dim DousenID As String = Nothing
            NewLocation = GetNearDousenAbsLocation(Location, DousenID, Nothing, ID)

            DR_Point.Item("X") = NewLocation.X
            DR_Point.Item("Y") = NewLocation.Y

            Dim DR_Dousen_DousenID As String = DR_Point.Item("DousenID")
            MSP.DSZ.Dousen.SetDousenRect(DR_Dousen_DousenID)

        End If

    End Sub

    ''' <summary>
    ''' Adds up the segment lengths of the line in metres, walking the points in ascending Index. It
    ''' stops early for an unknown line or while the scale is not calibrated.
    ''' </summary>
    Public Sub SetDousenDistance(DousenID As String)
        If IsNothing(MSP.DSZ.Dousen.DT_Dousen.Rows.Find(DousenID)) = True Then
            Exit Sub
        End If

        Dim ImgID As String = FloorImgSet.TagID
        Dim Res As Resolution = GetResolution()
        Dim DR_Points() As DataRow = MSP.DSZ.Dousen.DT_Point.Select("[DousenID] = '" & DousenID & "'", "[Index] ASC")
        Dim tgtPt As PointF
        Dim srcPt As New PointF
        Dim DR_Point As DataRow
        Dim Distance As Single = 0

        If Res.HOR = -1 OrElse Res.VER = -1 Then
            Exit Sub
        End If

        For Idx As Integer = 0 To DR_Points.Length - 1
            DR_Point = DR_Points(Idx)
            tgtPt.X = CSng(DR_Point.Item("X"))
            tgtPt.Y = CSng(DR_Point.Item("Y"))

            If Idx > 0 Then
                ' The first point only seeds srcPt; each later point adds its length from the
                ' previous one.
                Distance += GetBottomDistance(srcPt.X, srcPt.Y, tgtPt.X, tgtPt.Y, Res)
            End If
            srcPt.X = tgtPt.X
            srcPt.Y = tgtPt.Y

        Next

    End Sub

    ''' <summary>
    ''' True when any point row refers to DousenID.
    ''' </summary>
    Public Function IsContainsDousen(DousenID As String) As Boolean

        Return MSP.DSZ.Dousen.DT_Point.Select("[DousenID] = '" & DousenID & "'", "[Index] ASC").Length > 0

    End Function

    ''' <summary>
    ''' Returns the point of the line with the highest Index, or (Single.MinValue, Single.MinValue)
    ''' as a marker when the line has no points.
    ''' </summary>
    Public Function GetLastDousenPointF(DousenID As String) As PointF
        Dim Ret As New PointF(Single.MinValue, Single.MinValue)

        If IsContainsDousen(DousenID) = True Then
            Dim DR_Dousens() As DataRow = MSP.DSZ.Dousen.DT_Point.Select("[DousenID] = '" & DousenID & "'", "[Index] ASC")
            Dim DR_Dousen As DataRow = DR_Dousens(DR_Dousens.Length - 1)
            Ret.X = Val(DR_Dousen.Item("X").ToString)
            Ret.Y = Val(DR_Dousen.Item("Y").ToString)
        End If

        Return Ret

    End Function

    ''' <summary>
    ''' Selects the line whose edge is nearest the press within 16 drawing units. Lines are scanned
    ''' by descending ZOrder, and only a strictly smaller distance replaces the result, so on a tie
    ''' the line higher in ZOrder wins. The selection Rect is the bounding box of all its points:
    ''' points (10,40), (60,20) and (30,90) give (10,20) sized 50 x 70. OffsetSize is measured from
    ''' that box's corner.
    ''' </summary>
    Public Sub SelectDousen(Location As Point)
        With Me

            Dim OrgPos As PointF = .DisplaySet.GetAbsoluteCoordinates(Location, .DisplaySet.Offset, .DisplaySet.Scale)

            Dim DR_Result As DataRow = Nothing

            Dim DR_Dousens() As DataRow = MSP.DSZ.Dousen.DT_Dousen.Select("", "[ZOrder] DESC")
            Dim DousenID As String
            Dim DT_Point As DataTable = MSP.DSZ.Dousen.DT_Point
            Dim DR_Points() As DataRow
            Dim PtF_1 As New PointF
            Dim PtF_2 As New PointF

            ' The 16-unit range is in drawing units, so its size on screen changes with the zoom.
            Dim RangeZ As Single = 16
            Dim RangeC As Single
            Dim MinDistance As Single = Single.MaxValue

            For Each DR_Dousen In DR_Dousens

                DousenID = DR_Dousen.Item("ID")
                DR_Points = DT_Point.Select("[DousenID]='" & DousenID & "'", "[Index] ASC")

                For Idx As Integer = 0 To DR_Points.Length - 2

                    PtF_1.X = CSng(DR_Points(Idx).Item("X"))
                    PtF_1.Y = CSng(DR_Points(Idx).Item("Y"))
                    PtF_2.X = CSng(DR_Points(Idx + 1).Item("X"))
                    PtF_2.Y = CSng(DR_Points(Idx + 1).Item("Y"))

                    '座標軸から線分への距離
                    RangeC = CheckLine.CheckOnLine(PtF_1.X, PtF_1.Y, PtF_2.X, PtF_2.Y, OrgPos.X, OrgPos.Y, RangeZ)

                    If RangeC >= 0 Then
                        If RangeC <= RangeZ Then
                            If MinDistance > RangeC Then
                                MinDistance = RangeC
                                DR_Result = DR_Dousen
                            End If
                        End If
                    End If

                Next

            Next

            If IsNothing(DR_Result) = False Then
                DousenID = DR_Result.Item("ID")

                DR_Points = DT_Point.Select("[DousenID]='" & DousenID & "'", "[Index] ASC")

                Dim ItemX As Single
                Dim ItemY As Single
                Dim MinX As Single = Single.MaxValue
                Dim MinY As Single = Single.MaxValue
                Dim MaxX As Single = Single.MinValue
                Dim MaxY As Single = Single.MinValue

                For Each DR_Point In DR_Points
                    ItemX = CSng(DR_Point.Item("X"))
                    ItemY = CSng(DR_Point.Item("Y"))
                    If MinX > ItemX Then MinX = ItemX
                    If MinY > ItemY Then MinY = ItemY
                    If MaxX < ItemX Then MaxX = ItemX
                    If MaxY < ItemY Then MaxY = ItemY
                Next

                ItemX = MinX
                ItemY = MinY
                Dim ItemW As Single = MaxX - MinX
                Dim ItemH As Single = MaxY - MinY

                ReDim Preserve .ArySelectionSet(.ArySelectionSet.Length)
                .ArySelectionSet(.ArySelectionSet.Length - 1).DR = DR_Result
                .ArySelectionSet(.ArySelectionSet.Length - 1).Index = DR_Result.Table.Rows.IndexOf(DR_Result)
                .ArySelectionSet(.ArySelectionSet.Length - 1).Rect = New RectangleF(ItemX, ItemY, ItemW, ItemH)
                .ArySelectionSet(.ArySelectionSet.Length - 1).OffsetSize = New SizeF(ItemX - OrgPos.X, ItemY - OrgPos.Y)
                .ArySelectionSet(.ArySelectionSet.Length - 1).Type = SelectionType.Dousen

            End If

        End With
    End Sub

    ''' <summary>
    ''' Selects the vertex nearest the press within 16 drawing units, over all lines. Rows are
    ''' ordered by descending DousenID and Index, and a tie keeps the earlier row.
    ''' </summary>
    Public Sub SelectDousenPoint(Location As Point)
        With Me

            Dim OrgPos As PointF = .DisplaySet.GetAbsoluteCoordinates(Location, .DisplaySet.Offset, .DisplaySet.Scale)
            Dim DT_Point As DataTable = MSP.DSZ.Dousen.DT_Point
            Dim DR_Result As DataRow = Nothing

            Dim RangeZ As Single = 16
            Dim RangeC As Single
            Dim MinDistance As Single = Single.MaxValue

            Dim DRX As PointF

            Dim DR_Points() As DataRow = DT_Point.Select("", "[DousenID] DESC, [Index] DESC")

            '最前面の点
            For Each DR_Point In DR_Points

                DRX.X = CSng(DR_Point.Item("X"))
                DRX.Y = CSng(DR_Point.Item("Y"))

                RangeC = CSng(Math.Sqrt((DRX.X - OrgPos.X) ^ 2 + (DRX.Y - OrgPos.Y) ^ 2))

                If RangeC >= 0 Then
                    If RangeC <= RangeZ Then
                        If MinDistance > RangeC Then
                            MinDistance = RangeC
                            DR_Result = DR_Point
                        End If
                    End If
                End If

            Next

            If IsNothing(DR_Result) = False Then

                ' Top left of a 16 x 16 box centred on the vertex: a vertex at (50,30) gives
                ' (42,22).
                Dim X As Single = CSng(DR_Result.Item("X") - 8)
                Dim Y As Single = CSng(DR_Result.Item("Y") - 8)
                Dim W As Single = 16
                Dim H As Single = 16

                ReDim Preserve .ArySelectionSet(.ArySelectionSet.Length)
                .ArySelectionSet(.ArySelectionSet.Length - 1).DR = DR_Result
                .ArySelectionSet(.ArySelectionSet.Length - 1).Index = DR_Result.Table.Rows.IndexOf(DR_Result)
                .ArySelectionSet(.ArySelectionSet.Length - 1).Rect = New RectangleF(X, Y, W, H)
                .ArySelectionSet(.ArySelectionSet.Length - 1).OffsetSize = New SizeF(X - OrgPos.X, Y - OrgPos.Y)
                .ArySelectionSet(.ArySelectionSet.Length - 1).Type = SelectionType.DousenPoint

            End If

        End With
    End Sub

    ''' <summary>
    ''' Selects the topmost shape, by descending Shape_ZOrder and then Shape_ID, whose unrotated
    ''' bounding box contains the press, edges included. Unlike GetSelectionSet_ShapeFromDataRow, it
    ''' tests the box for every shape type, ellipses included.
    ''' </summary>
    Public Sub SelectShape(Location As Point)
        Dim DR_Shapes() As DataRow = MSP.DSZ.Shape.DT_Shape.Select("", "[Shape_ZOrder] DESC,[Shape_ID] DESC")

        Dim OrgPos As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

        Dim ID As String

        Dim X As Single
        Dim Y As Single
        Dim W As Single
        Dim H As Single

        For Each DR_Shape In DR_Shapes
            ID = DR_Shape.Item("Shape_ID")
            X = CSng(DR_Shape.Item("Shape_X"))
            Y = CSng(DR_Shape.Item("Shape_Y"))
            W = CSng(DR_Shape.Item("Shape_Width"))
            H = CSng(DR_Shape.Item("Shape_Height"))

            If X <= OrgPos.X AndAlso OrgPos.X <= X + W AndAlso Y <= OrgPos.Y AndAlso OrgPos.Y <= Y + H Then

                ReDim Preserve ArySelectionSet(ArySelectionSet.Length)
                ArySelectionSet(ArySelectionSet.Length - 1).DR = DR_Shape
                ArySelectionSet(ArySelectionSet.Length - 1).Index = DR_Shape.Table.Rows.IndexOf(DR_Shape)
                ArySelectionSet(ArySelectionSet.Length - 1).Rect = New RectangleF(X, Y, W, H)
                ArySelectionSet(ArySelectionSet.Length - 1).OffsetSize = New SizeF(X - OrgPos.X, Y - OrgPos.Y)
                ArySelectionSet(ArySelectionSet.Length - 1).Type = SelectionType.Shape

                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Places the shape at pointer + OffsetSize in drawing coordinates. The offset comes from the
    ''' press, so the grab point stays under the cursor.
    ''' </summary>
    Public Sub MoveShape(Location As PointF, OffsetSize As SizeF, ByRef DR_Shape As DataRow)

        Dim AbsolutePos As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

        Dim NewLocationX As Single = AbsolutePos.X + OffsetSize.Width
        Dim NewLocationY As Single = AbsolutePos.Y + OffsetSize.Height

        DR_Shape.Item("Shape_X") = NewLocationX
        DR_Shape.Item("Shape_Y") = NewLocationY

    End Sub

    ''' <summary>
    ''' Resizes each selected Shape row for the dragged grip. Left and top grips shift the origin
    ''' and shrink the size by the same amount, keeping the opposite edge fixed: X 100 with width 50
    ''' dragged by TopLeft to X 120 gives X 120 with width 30, and the right edge stays at 150.
    ''' Right and bottom grips change only the size.
    ''' </summary>
    Public Sub MoveGrip(Location As PointF, ControlMode As ControlMode, ByRef ArySelectionSet() As DousenzuLayout.SelectionSet)

        Dim AbsolutePos As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

        For Each Selection As DousenzuLayout.SelectionSet In ArySelectionSet

            If Selection.DR.Table.TableName = "Shape" Then

                With Selection.DR

                    Dim RX As Single = CSng(.Item("Shape_X"))
                    Dim RY As Single = CSng(.Item("Shape_Y"))
                    Dim RW As Single = CSng(.Item("Shape_Width"))
                    Dim RH As Single = CSng(.Item("Shape_Height"))

                    Dim CX As Single = RW / 2
                    Dim CY As Single = RH / 2

                    Dim OffsetX As Single = 0
                    Dim OffsetY As Single = 0
                    Dim OffsetW As Single = 0
                    Dim OffsetH As Single = 0

                    Dim moveX As Single = RX
                    Dim moveY As Single = RY
                    Dim moveW As Single = RW
                    Dim moveH As Single = RH

                    ' Each grip changes only the edges it touches; the Offset values for the other
                    ' edges stay 0.
                    Select Case ControlMode
                        Case DousenzuLayout.ControlMode.SelectionGripTopLeft
                            OffsetX = AbsolutePos.X - RX
                            OffsetY = AbsolutePos.Y - RY
                            OffsetW = -OffsetX
                            OffsetH = -OffsetY

                        Case DousenzuLayout.ControlMode.SelectionGripTopMid
                            OffsetY = AbsolutePos.Y - RY
                            OffsetH = -OffsetY

                        Case DousenzuLayout.ControlMode.SelectionGripTopRight
                            OffsetY = AbsolutePos.Y - RY
                            OffsetW = AbsolutePos.X - (RX + RW)
                            OffsetH = -OffsetY

                        Case DousenzuLayout.ControlMode.SelectionGripMidLeft
                            OffsetX = AbsolutePos.X - RX
                            OffsetW = -OffsetX

                        Case DousenzuLayout.ControlMode.SelectionGripMidRight
                            OffsetW = AbsolutePos.X - (RX + RW)

                        Case DousenzuLayout.ControlMode.SelectionGripBottomLeft
                            OffsetX = AbsolutePos.X - RX
                            OffsetW = -OffsetX
                            OffsetH = AbsolutePos.Y - (RY + RH)

                        Case DousenzuLayout.ControlMode.SelectionGripBottomMid
                            OffsetH = AbsolutePos.Y - (RY + RH)

                        Case DousenzuLayout.ControlMode.SelectionGripBottomRight
                            OffsetW = AbsolutePos.X - (RX + RW)
                            OffsetH = AbsolutePos.Y - (RY + RH)

                    End Select

                    moveX = RX + OffsetX
                    moveY = RY + OffsetY
                    moveW = RW + OffsetW
                    moveH = RH + OffsetH

                    ' Width and height do not go below 16 drawing units. This clamp comes after
                    ' the origin shift.
                    If moveW < 16 Then moveW = 16
                    If moveH < 16 Then moveH = 16

                    .Item("Shape_X") = moveX
                    .Item("Shape_Y") = moveY
                    .Item("Shape_Width") = moveW
                    .Item("Shape_Height") = moveH

                    ' Also stores the size in millimetres, as units × metres per unit × 1000, so
                    ' 400 units at 0.02 give 8000.
                    Dim Res As Resolution = GetResolution()
                    .Item("Shape_W_mm") = GetHorizontalDistance(moveX, moveX + moveW, Res.HOR) * 1000
                    .Item("Shape_H_mm") = GetHorizontalDistance(moveY, moveY + moveH, Res.VER) * 1000

                    ' The toolbar position boxes are updated only when a single item is selected.
                    If ArySelectionSet.Length = 1 Then
                        FrmMain.tstb_X.Text = moveX
                        FrmMain.tstb_Y.Text = moveY
                        FrmMain.tstb_X.Control.Refresh()
                        FrmMain.tstb_Y.Control.Refresh()
                    End If

                End With

            End If
        Next

    End Sub

    ''' <summary>
    ''' Turns the pointer's direction from the grip box centre into degrees, with straight up as 0
    ''' and angles growing clockwise in screen coordinates. Atan2 gives -180 to 180; adding 90 and
    ''' wrapping negatives by 360 gives values from 0 up to 360. Up gives 0, right 90 and left 270,
    ''' while up-left (-1,-1) gives -135 + 90 = -45, stored as 315. Every selected shape gets the
    ''' same absolute angle.
    ''' </summary>
    Public Sub RotateGrip(Location As PointF, ControlMode As ControlMode, ByRef ArySelectionSet() As DousenzuLayout.SelectionSet)

        Dim AbsolutePos As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

        Dim RefPt As PointF = SelectGripPoints.MidMid

        Dim Rotation As Single = (Math.Atan2(AbsolutePos.Y - RefPt.Y, AbsolutePos.X - RefPt.X) / Math.PI * 180) + 90

        For Each Selection As DousenzuLayout.SelectionSet In ArySelectionSet

            Dim DR_Shape As DataRow = Selection.DR

            If Rotation < 0 Then Rotation += 360
            ' Only Shape rows are rotated, as in MoveGrip; other selected rows are passed over.
            If DR_Shape.Table.TableName = "Shape" Then DR_Shape.Item("Shape_Rotation") = Rotation
        Next

        FrmMain.tstb_R.Text = Rotation
        FrmMain.tstb_R.Control.Refresh()

    End Sub

    ''' <summary>
    ''' Returns the topmost shape, by descending Shape_ZOrder, whose outline contains the point,
    ''' using each shape type's own test. A miss returns a default SelectionSet whose Type is None
    ''' and whose DR is Nothing.
    ''' </summary>
    Public Function GetSelectionSet_ShapeFromLocation(location As PointF, DisplaySet As DisplaySet) As DousenzuLayout.SelectionSet

        Dim AbsolutePos As PointF = DisplaySet.GetAbsoluteCoordinates(location, DisplaySet.Offset, DisplaySet.Scale)

        For Each DR_Shape As DataRow In MSP.DSZ.Shape.DT_Shape.Select("", "[Shape_ZOrder] DESC")

            Dim SelectionSet As DousenzuLayout.SelectionSet = GetSelectionSet_ShapeFromDataRow(DR_Shape, location, DisplaySet)

            ' Callers recognise a hit by Type Shape, since a miss comes back with Type None.
            If SelectionSet.Type = SelectionType.Shape Then
                Return SelectionSet
            End If

        Next

        Return New SelectionSet()

    End Function

    ''' <summary>
    ''' Tests one shape against the point in drawing coordinates. Ellipses use the ellipse inscribed
    ''' in their box, the rectangle types use the box itself, and an unknown Shape_Type matches
    ''' nothing. Shape_Rotation is not taken into account.
    ''' </summary>
    Public Function GetSelectionSet_ShapeFromDataRow(DR_Shape As DataRow, Location As PointF, DisplaySet As DisplaySet) As DousenzuLayout.SelectionSet

        Dim AbsolutePos As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

        Dim CX As Single = CSng(DR_Shape.Item("Shape_X"))
        Dim CY As Single = CSng(DR_Shape.Item("Shape_Y"))
        Dim W As Single = CSng(DR_Shape.Item("Shape_Width"))
        Dim H As Single = CSng(DR_Shape.Item("Shape_Height"))

        Select Case DR_Shape.Item("Shape_Type")
            Case MSP_Shape.ShapeType.Rectangle

                If General_RegionDetection.IsPointInRectangle(AbsolutePos.X, AbsolutePos.Y, CX, CY, W, H) = True Then
                    Return New SelectionSet() With {.DR = DR_Shape, .Index = DR_Shape.Table.Rows.IndexOf(DR_Shape), .Rect = New RectangleF(CX, CY, W, H),
                        .OffsetSize = New SizeF(CX - AbsolutePos.X, CY - AbsolutePos.Y), .Type = SelectionType.Shape}
                End If

            Case MSP_Shape.ShapeType.Ellipse

                ' Centre and radii of the ellipse inscribed in the X, Y, W, H box.
                Dim EllipseCenterX As Single = CX + W / 2
                Dim EllipseCenterY As Single = CY + H / 2
                Dim EllipseRadiusX As Single = W / 2
                Dim EllipseRadiusY As Single = H / 2

                If General_RegionDetection.IsPointInEllipse(AbsolutePos.X, AbsolutePos.Y, EllipseCenterX, EllipseCenterY, EllipseRadiusX, EllipseRadiusY) = True Then
                    Return New SelectionSet() With {.DR = DR_Shape, .Index = DR_Shape.Table.Rows.IndexOf(DR_Shape), .Rect = New RectangleF(CX, CY, W, H),
                         .OffsetSize = New SizeF(CX - AbsolutePos.X, CY - AbsolutePos.Y), .Type = SelectionType.Shape}
                End If

            Case MSP_Shape.ShapeType.HalfEllipseRectangle
                If General_RegionDetection.IsPointInRectangle(AbsolutePos.X, AbsolutePos.Y, CX, CY, W, H) = True Then
                    Return New SelectionSet() With {.DR = DR_Shape, .Index = DR_Shape.Table.Rows.IndexOf(DR_Shape), .Rect = New RectangleF(CX, CY, W, H),
                        .OffsetSize = New SizeF(CX - AbsolutePos.X, CY - AbsolutePos.Y), .Type = SelectionType.Shape}
                End If

            Case MSP_Shape.ShapeType.RoundedRectangle
                If General_RegionDetection.IsPointInRectangle(AbsolutePos.X, AbsolutePos.Y, CX, CY, W, H) = True Then
                    Return New SelectionSet() With {.DR = DR_Shape, .Index = DR_Shape.Table.Rows.IndexOf(DR_Shape), .Rect = New RectangleF(CX, CY, W, H),
                        .OffsetSize = New SizeF(CX - AbsolutePos.X, CY - AbsolutePos.Y), .Type = SelectionType.Shape}
                End If
        End Select

        Return New SelectionSet()

    End Function

End Class
