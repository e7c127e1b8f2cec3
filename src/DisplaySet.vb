''' <summary>
''' Keeps the view state of a zoomable, pannable image display and converts between screen and image
''' coordinates. Zoom steps an integer zoom level and maps it to Scale through GetZoomValue. It then
''' moves Offset so the point under the cursor stays in place. DragMove, WheelMove and SetMoveOffset
''' shift Offset and ImageLocation together. Setting LastMouseMoveLocation or CurrentMouseLocation
''' also stores the matching image coordinates from the Offset and Scale current at that moment, so
''' those setters belong after any zoom or pan.
''' </summary>
Public Class DisplaySet

#Region "イメージデータ"
    Public IMG As Drawing.Image
    Public Property ImageLocation As Drawing.PointF = New Drawing.PointF(0, 0)

#Region "過去のデータ保持"
    Public Property LastImageSize As Drawing.Size
    Public Property LastImageOffset As Drawing.Point
    Public Property LastImageScale As Single
#End Region

#End Region

#Region "拡大・縮小・移動"
    Public Property Size As Drawing.Size
    Public Property Offset As Drawing.Point
    Public Property Scale As Single = 1

    Public Property LastMouseWheelDate As Date
    Public Property MouseWheelValue As Integer
    Public Property MouseWheelInitializeMillSecond As Integer = 1000
    Public Property MouseWheelUpdateMillSecond As Integer = 50
#End Region

#Region "複数レイヤーの描画時に使用する画像情報"
    Public Property ImageOffset As Drawing.Point
    Public Property ImageScale As Single = 1
    Public Property ImageSize As Drawing.Size
#End Region

#Region "ズーム/移動ステップ"
    ''' <summary>
    ''' Base wheel step in unscaled units; SetMoveOffset multiplies it by Scale, so at Scale 2 one
    ''' wheel notch moves 64.
    ''' </summary>
    Public Property ScrollSize As New Drawing.Size(32, 32)
    ''' <summary>
    ''' GetZoomValue maps level 9 to a scale of exactly 1, which matches the starting Scale of 1.
    ''' </summary>
    Private _DefaultZoomLevel As Single = 9
    Private _ZoomLevel As Single = _DefaultZoomLevel
    Public Property ZoomLevel As Integer
        Get
            Return _ZoomLevel
        End Get
        Set(value As Integer)
            _ZoomLevel = value
        End Set
    End Property
    Private _ZoomLevel_Min As Single = 0
    ''' <summary>
    ''' GetZoomValue maps level 0 to a scale of 0.1 and level 39 to a scale of 8.
    ''' </summary>
    Private _ZoomLevel_Max As Single = 39
    Public Property ZoomLevel_Min As Integer
        Get
            Return _ZoomLevel_Min
        End Get
        Set(value As Integer)
            _ZoomLevel_Min = value
        End Set
    End Property
    Public Property ZoomLevel_Max As Integer
        Get
            Return _ZoomLevel_Max
        End Get
        Set(value As Integer)
            _ZoomLevel_Max = value
        End Set
    End Property
    Public Property ZoomLevel_StepValue As Single = 0.1
#End Region

#Region "マウスポイント"

    ''' <summary>
    ''' Mouse positions and their image coordinates start at (Short.MinValue, Short.MinValue), far
    ''' from any real pointer position.
    ''' </summary>
    Private _LastMouseMoveLocation As Drawing.PointF = New Drawing.PointF(Short.MinValue, Short.MinValue)
    Public Property LastMouseMoveLocation As Drawing.PointF
        Get
            Return _LastMouseMoveLocation
        End Get
        Set(value As Drawing.PointF)
            _LastMouseMoveLocation = value
            ' Recomputes the image coordinates with the current Offset and Scale, so a later zoom
            ' or pan does not update the stored coordinates.
            _LastMouseMoveCoordinates = GetAbsoluteCoordinates(value, _Offset, _Scale)
        End Set
    End Property
    Private _CurrentMouseLocation As Drawing.PointF = New Drawing.PointF(Short.MinValue, Short.MinValue)
    Public Property CurrentMouseLocation As Drawing.PointF
        Get
            Return _CurrentMouseLocation
        End Get
        Set(value As Drawing.PointF)
            _CurrentMouseLocation = value
            _CurrentMouseCoordinates = GetAbsoluteCoordinates(value, _Offset, _Scale)
        End Set
    End Property

    Private _LastMouseMoveCoordinates As Drawing.PointF = New Drawing.PointF(Short.MinValue, Short.MinValue)
    Public Property LastMouseMoveCoordinates As Drawing.PointF
        Get
            Return _LastMouseMoveCoordinates
        End Get
        Set(value As Drawing.PointF)
            _LastMouseMoveCoordinates = value
        End Set
    End Property
    Private _CurrentMouseCoordinates As Drawing.PointF = New Drawing.PointF(Short.MinValue, Short.MinValue)
    Public Property CurrentMouseCoordinates As Drawing.PointF
        Get
            Return _CurrentMouseCoordinates
        End Get
        Set(value As Drawing.PointF)
            _CurrentMouseCoordinates = value
        End Set
    End Property
#End Region

#Region "印刷情報"
    Private _PrintMode As Boolean
    Public Property PrintMode As Boolean
        Get
            Return _PrintMode
        End Get
        Set(value As Boolean)
            _PrintMode = value
        End Set
    End Property

#End Region

#Region "コンストラクタ"
    Public Sub New()
        Initialize()
    End Sub
#End Region

#Region "初期化"
    ''' <summary>
    ''' Resets offset, scale, zoom range, scroll step and image position to their starting values,
    ''' and the mouse fields to Short.MinValue. Size, ImageOffset, ImageSize, LastImageSize and the
    ''' wheel fields keep their values.
    ''' </summary>
    Public Sub Initialize()
        _ImageLocation = New Drawing.PointF(0, 0)
        _ImageScale = 1
        _LastImageOffset = New Drawing.Point(0, 0)
        _LastImageScale = 1
        _Offset = New Drawing.Point(0, 0)
        _Scale = 1
        _ScrollSize = New Drawing.Size(32, 32)
        _ZoomLevel = _DefaultZoomLevel
        _ZoomLevel_Min = 0
        _ZoomLevel_Max = 39
        _ZoomLevel_StepValue = 0.1
        _LastMouseMoveLocation = New Drawing.Point(Short.MinValue, Short.MinValue)
        _CurrentMouseLocation = New Drawing.Point(Short.MinValue, Short.MinValue)


        _LastMouseMoveCoordinates = New Drawing.PointF(Short.MinValue, Short.MinValue)
        _CurrentMouseCoordinates = New Drawing.PointF(Short.MinValue, Short.MinValue)

    End Sub
#End Region

#Region "ズーム"

    ''' <summary>
    ''' Changes the zoom by at most one level and keeps the image point under ZoomPoint fixed on
    ''' screen. Example: Offset 0, Scale 1 to 1.1, ZoomPoint.X 100 gives Offset.X = 100 - 100 * 1.1
    ''' = -10, and image point 100 still lands at 100 * 1.1 - 10 = 100.
    ''' </summary>
    Public Sub Zoom(OffsetZoomLevel As Integer, ZoomPoint As Drawing.Point)

        Dim OffsetPoint As Drawing.Point = _Offset
        Dim LastScale As Single = _Scale


        ' Only the sign counts, and any magnitude moves a single level. With zero, Scale is
        ' unchanged, the ratio is 1 and Offset comes out as before.
        If OffsetZoomLevel < 0 Then
            ZoomOut()
        ElseIf OffsetZoomLevel > 0 Then
            ZoomIn()
        End If

        ' The Single result is rounded into the integer Point field.
        _Offset.X = ZoomPoint.X - (ZoomPoint.X - OffsetPoint.X) * _Scale / LastScale
        _Offset.Y = ZoomPoint.Y - (ZoomPoint.Y - OffsetPoint.Y) * _Scale / LastScale

    End Sub

    Public Sub ZoomIn()
        _ZoomLevel += 1
        ' At the limit the level stays clamped, Scale keeps its value and Zoom leaves Offset where
        ' it was.
        If _ZoomLevel > _ZoomLevel_Max Then
            _ZoomLevel = _ZoomLevel_Max
        End If
        _Scale = GetZoomValue(_ZoomLevel)
    End Sub
    Public Sub ZoomOut()
        _ZoomLevel -= 1
        If _ZoomLevel < _ZoomLevel_Min Then
            _ZoomLevel = _ZoomLevel_Min
        End If
        _Scale = GetZoomValue(_ZoomLevel)
    End Sub
    ''' <summary>
    ''' Splits levels into bands of ten whose scale doubles from band to band. Levels 0 to 8 give
    ''' 0.1 to 0.9, 9 to 19 give 1 to 2 in steps of 0.1, 19 to 29 give 2 to 4 in steps of 0.2, and
    ''' 29 to 39 give 4 to 8 in steps of 0.4.
    ''' </summary>
    Public Function GetZoomValue(zLevel As Integer) As Single
        Dim zl As Integer = zLevel + 1
        Dim RotateNumber As Integer = 0
        If zl / 10 >= 1 Then
            RotateNumber = 1
        End If
        ' Trace for level 14: zl 15, RotateNumber 1, n = Int(2.5) - 1 = 1, ff_Base 2, ff_Add 0.5,
        ' fFix = 2 - 1 = 1, result = 1 + 0.5 * 2 / 2 = 1.5.
        Dim n As Integer = Int((zl + 10) / 10) - 1
        Dim ff_Base As Integer = 2 ^ n
        Dim ff_Add As Single = (zl - (Int((zl / 10)) * 10)) / 10
        Dim fFix As Double = ff_Base - ff_Base / (RotateNumber + 1)
        Dim ff As Single
        ff = fFix + ff_Add * ff_Base / (RotateNumber + 1)
        Return ff
    End Function
    ''' <summary>
    ''' Uses the straight line that GetZoomValue follows for scales 0.1 to 2. Example: 1.5 gives 0.5
    ''' * 10 + 9 = 14, and 0.5 gives 4; Scale itself is left as it was.
    ''' </summary>
    Public Sub SetZoomIndex_FromZoomValue(ZoomValue As Single)
        _ZoomLevel = (ZoomValue - 1.0) * 10 + 9
    End Sub
#End Region

#Region "画像の位置/移動"
    ''' <summary>
    ''' With IsAbsolute the value replaces ImageLocation; otherwise it is added as a delta.
    ''' </summary>
    Public Sub SetImageLocation(Value As Drawing.Point, IsAbsolute As Boolean)
        If IsAbsolute = True Then
            _ImageLocation = Value
        Else
            _ImageLocation.X += Value.X
            _ImageLocation.Y += Value.Y
        End If
    End Sub
    ''' <summary>
    ''' Pans by the pointer movement since the last stored location. Example: last (100, 50) and now
    ''' (110, 45) shift both ImageLocation and Offset by (10, -5). While LastMouseMoveLocation still
    ''' holds Short.MinValue, the delta is measured from (-32768, -32768), so it needs setting when
    ''' a drag starts.
    ''' </summary>
    Public Sub DragMove(MovePoint As Drawing.Point)
        Dim OffsetPoint As Drawing.Point
        OffsetPoint.X = MovePoint.X - _LastMouseMoveLocation.X
        OffsetPoint.Y = MovePoint.Y - _LastMouseMoveLocation.Y
        SetImageLocation(OffsetPoint, False)
        _Offset.X += OffsetPoint.X
        _Offset.Y += OffsetPoint.Y
        ' Writes the backing field directly, so LastMouseMoveCoordinates keeps its earlier value.
        _LastMouseMoveLocation = MovePoint
    End Sub
    ''' <summary>
    ''' Shift turns the step horizontal; MoveValue counts steps and its sign gives the direction, so
    ''' -1 without Shift moves Offset.Y by -32 * Scale.
    ''' </summary>
    Public Sub WheelMove(MoveValue As Integer, isShift As Boolean)
        Dim OffsetSize As Drawing.Size
        If isShift Then
            OffsetSize = New Drawing.Size(_ScrollSize.Width * MoveValue, 0)
        Else
            OffsetSize = New Drawing.Size(0, _ScrollSize.Height * MoveValue)
        End If
        SetMoveOffset(OffsetSize)
    End Sub
    Public Sub SetMoveOffset(OffsetSize As Drawing.Size)
        ' Width and height times Scale are rounded to integers for both ImageLocation and Offset.
        SetImageLocation(New Drawing.Point(OffsetSize.Width * _Scale, OffsetSize.Height * _Scale), False)
        _Offset.X += OffsetSize.Width * _Scale
        _Offset.Y += OffsetSize.Height * _Scale
    End Sub
#End Region

#Region "位置の変換"
    ''' <summary>
    ''' Screen to image: subtract the offset, then divide by the scale. Example: Location (110, 60),
    ''' Offset (10, 20), Scale 2 gives (50, 20).
    ''' </summary>
    Public Function GetAbsoluteCoordinates(Location As Drawing.PointF, CurrentOffset As Drawing.Point, CurrentScale As Single) As Drawing.PointF
        Dim ResultValue As Drawing.PointF
        ResultValue.X = (Location.X - CurrentOffset.X) / CurrentScale
        ResultValue.Y = (Location.Y - CurrentOffset.Y) / CurrentScale

        Return ResultValue

    End Function
    ''' <summary>
    ''' Image to screen, the reverse of GetAbsoluteCoordinates: (50, 20) with Offset (10, 20) and
    ''' Scale 2 gives (110, 60).
    ''' </summary>
    Public Function GetRelationalLocation(Location As Drawing.PointF, CurrentOffset As Drawing.Point, CurrentScale As Single) As Drawing.PointF
        Dim ResultValue As Drawing.PointF
        ResultValue.X = (Location.X - CurrentOffset.X) / CurrentScale
        ResultValue.Y = (Location.Y - CurrentOffset.Y) / CurrentScale

        ResultValue.X = Location.X * CurrentScale + CurrentOffset.X
        ResultValue.Y = Location.Y * CurrentScale + CurrentOffset.Y

        Return ResultValue
    End Function

#End Region

#Region "GetFitScale_Rect"

    ''' <summary>
    ''' Passes dstRect as the area and ImageSize as the target, and discards the computed scale.
    ''' </summary>
    Public Function GetFitScale_Rect(dstRect As Drawing.Rectangle, ImageSize As Drawing.Size) As Drawing.Rectangle

        Dim ImageAreaRect As New Drawing.Rectangle(0, 0, ImageSize.Width, ImageSize.Height)
        Dim ImageScale As Single = 1
        Return GetFitScale_Rect(dstRect, ImageSize, ImageScale)
    End Function

    ''' <summary>
    ''' Takes the smaller of the width and height ratios so the whole area fits in dstSize, and
    ''' returns that scale through ResultScale. Example: area (0, 0, 200, 100) into 100 by 100 gives
    ''' ratios 0.5 and 1, so scale 0.5 and size 100 by 50.
    ''' </summary>
    Public Function GetFitScale_Rect(ImageAreaRect As Drawing.Rectangle, dstSize As Drawing.Size, ByRef ResultScale As Single) As Drawing.Rectangle
        Dim ResultV As Drawing.Rectangle
        Dim Scale As Single
        ' A zero-sized area cannot be divided by, so the result is scale 1 and a rectangle
        ' covering dstSize at the origin.
        If ImageAreaRect.Width = 0 OrElse ImageAreaRect.Height = 0 Then
            Scale = 1
            ResultV = New Drawing.Rectangle(0, 0, dstSize.Width, dstSize.Height)
        Else
            If dstSize.Width / ImageAreaRect.Width <= dstSize.Height / ImageAreaRect.Height Then
                Scale = dstSize.Width / ImageAreaRect.Width
            Else
                Scale = dstSize.Height / ImageAreaRect.Height
            End If
            ResultV.X = ImageAreaRect.X * Scale
            ResultV.Y = ImageAreaRect.Y * Scale
            ResultV.Width = ImageAreaRect.Width * Scale
            ResultV.Height = ImageAreaRect.Height * Scale
            ' Moves the position by half the scaled size minus half the target size, so the
            ' centres align. In the example above X = 0 + 50 - 50 = 0 and Y = 0 + 25 - 50 = -25.
            ResultV.X = ResultV.X + (ResultV.Width / 2) - (dstSize.Width / 2)
            ResultV.Y = ResultV.Y + (ResultV.Height / 2) - (dstSize.Height / 2)
        End If
        ResultScale = Scale
        Return ResultV

    End Function

    ''' <summary>
    ''' Fits the image to the target width alone and centres it horizontally, with its top at
    ''' dstRect.Y. Example: image 200 by 100 into (10, 20, 100, 300) gives scale 0.5 and the
    ''' rectangle (10, 20, 100, 50).
    ''' </summary>
    Public Function GetFitScale_Width(ImageSize As Drawing.Size, dstRect As Drawing.Rectangle, ByRef ResultScale As Single) As Drawing.Rectangle
        Dim Scale As Single = dstRect.Width / ImageSize.Width
        Dim ResultV As Drawing.Rectangle
        ResultV.Width = ImageSize.Width * Scale
        ResultV.Height = ImageSize.Height * Scale

        ResultV.X = dstRect.X + dstRect.Width / 2 - ResultV.Width / 2
        ResultV.Y = dstRect.Y

        ResultScale = Scale
        Return ResultV

    End Function

#End Region

End Class
