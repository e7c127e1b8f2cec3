''' <summary>
''' Lays out the areas of a printable schedule sheet and maps between sheet coordinates and times or
''' rows. The constructor places the title, service-day and header bands, and SetArea then stacks
''' the schedule grid, the point caption and the point box under them from the staff counts in a
''' DataTable. The hit-test functions convert a view location to sheet coordinates through
''' DisplaySet, then walk the kondate/staff rows, the label table or the item table to build a
''' SelectionSet. GetTime, GetCoordinates_FromTimeAndRateY and GetRectangle share one linear time
''' axis, so SetArea must run before any of them.
''' </summary>
Public Class MSP_KouteihyouArea
    ''' <summary>
    ''' Layout constants in sheet units; the kondate and staff widths also fix where the time axis
    ''' starts inside the schedule grid.
    ''' </summary>
    Public Const DefaultPaddingSize As Single = 48.0F
    Public Const DefaultWidth As Single = 1920.0F
    Public Const DefaultRowHeight As Single = 120.0F
    Public Const DefaultKondateWidth As Single = 200.0F
    Public Const DefaultStaffWidth As Single = 128.0F

    ''' <summary>
    ''' Kept out of XML serialization, so a serialized instance holds only the layout values.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public ActSelectionSet As SelectionSet

#Region "領域"
    Public Property Padding_W As Single
    Public Property Padding_H As Single
    Public Property PrintArea_W As Single
    Public Property PrintArea_H As Single

    Public Property Title_X As Single
    Public Property Title_Y As Single
    Public Property Title_W As Single
    Public Property Tilte_H As Single

    Public Property ServieDay_X As Single
    Public Property ServieDay_Y As Single
    Public Property ServieDay_W As Single
    Public Property ServieDay_H As Single

    Public Property HeaderArea_X As Single
    Public Property HeaderArea_Y As Single
    Public Property HeaderArea_W As Single
    Public Property HeaderArea_H As Single

    Public Property Kouteihyou_X As Single
    Public Property Kouteihyou_Y As Single
    Public Property Kouteihyou_W As Single
    Public Property Kouteihyou_H As Single
    Public Property Kouteihyou_Rect As RectangleF

    Public Property PointString_X As Single
    Public Property PointString_Y As Single
    Public Property PointString_W As Single
    Public Property PointString_H As Single
    Public Property PointStringRect As RectangleF

    Public Property PointBox_X As Single
    Public Property PointBox_Y As Single
    Public Property PointBox_W As Single
    Public Property PointBox_H As Single
    Public Property PointBoxRect As RectangleF
    Public Property PointBoxText As String

    Public Property Legend_X As Single
    Public Property Legend_Y As Single
    Public Property Legend_W As Single
    Public Property Legend_H As Single
    Public Property LegendRect As RectangleF

#End Region

    ''' <summary>
    ''' Bands stack from the top: title at Y 48, service day at 96 (48 + 48), header at 148 (96 +
    ''' 52); each is 1824 wide (1920 − 2 × 48).
    ''' </summary>
    Public Sub New()
        Padding_W = DefaultPaddingSize
        Padding_H = DefaultPaddingSize
        PrintArea_W = DefaultWidth ' A3横
        Title_X = Padding_W
        Title_Y = Padding_H
        Title_W = PrintArea_W - (Padding_W * 2)
        Tilte_H = DefaultPaddingSize
        ServieDay_X = Padding_W
        ServieDay_Y = Padding_H + Tilte_H
        ServieDay_W = PrintArea_W - (Padding_W * 2)
        ServieDay_H = 52
        HeaderArea_X = Padding_W
        HeaderArea_Y = Padding_H + Tilte_H + ServieDay_H
        HeaderArea_W = PrintArea_W - (Padding_W * 2)
        HeaderArea_H = 40
        Initialize()
    End Sub

    ''' <summary>
    ''' Clears the text shown in the point box; the constructor calls it, and calling it again
    ''' resets only that text.
    ''' </summary>
    Public Sub Initialize()
        PointBoxText = ""
    End Sub


    ''' <summary>
    ''' Grid height and the total print height depend on the staff rows, so this has to run again
    ''' whenever DT_KondateStaffs changes.
    ''' </summary>
    Sub SetArea(DT_KondateStaffs As DataTable)
        Legend_W = 0
        Dim FixedLegendW As Integer = 0
        If Legend_W > 0 Then
            FixedLegendW = CInt(Legend_W + DefaultPaddingSize * 0.5F)
        End If

        Kouteihyou_X = Padding_W
        ' With the constructor's values the grid starts at 48 + 48 + 52 + 40 = 188, just under the
        ' header band.
        Kouteihyou_Y = Title_Y + Tilte_H + ServieDay_H + HeaderArea_H
        ' With the default width this gives 1920 − 0 − 96 = 1824.
        Kouteihyou_W = PrintArea_W - FixedLegendW - (Padding_W * 2)
        Kouteihyou_H = GetKouteihyouAreaHeight(DT_KondateStaffs)
        Kouteihyou_Rect = New RectangleF(Kouteihyou_X, Kouteihyou_Y, Kouteihyou_W, Kouteihyou_H)

        ' The point caption and the point box hang directly under the grid, using its X and width.
        PointString_X = Kouteihyou_X
        PointString_Y = Kouteihyou_Y + Kouteihyou_H
        PointString_W = Kouteihyou_W
        PointString_H = 40
        PointStringRect = New Rectangle(PointString_X, PointString_Y, PointString_W, PointString_H)
        PointBox_X = PointString_X
        PointBox_Y = PointString_Y + PointString_H
        PointBox_W = PointString_W
        PointBox_H = DefaultRowHeight
        PointBoxRect = New Rectangle(PointBox_X, PointBox_Y, PointBox_W, PointBox_H)

        ' The legend reuses the service-day band's position and size.
        Legend_X = ServieDay_X
        Legend_Y = ServieDay_Y
        Legend_W = ServieDay_W
        Legend_H = ServieDay_H

        ' The page height grows with the staff rows: with 3 rows the grid ends at 188 + 360 = 548,
        ' the caption at 588, the box at 708, so PrintArea_H = 756.
        PrintArea_H = PointBox_Y + PointBox_H + Padding_H

    End Sub

    ''' <summary>
    ''' Each staff name in each row gets one DefaultRowHeight, e.g. rows "A, B" and "C" give 3 × 120
    ''' = 360.
    ''' </summary>
    Function GetKouteihyouAreaHeight(DT_KondateStaffs As DataTable) As Single
        Dim StaffCount As Integer = 0
        Dim Staffs() As String
        For Each DR As DataRow In DT_KondateStaffs.Rows
            ' Spaces are stripped before splitting on commas, so "A, B" yields two names; an empty
            ' cell still yields one empty entry and counts as one row, and a trailing comma adds
            ' another.
            Staffs = DR("Staffs").ToString.Replace(" ", "").Split(",")
            StaffCount += Staffs.Length
        Next
        Return StaffCount * DefaultRowHeight
    End Function

    ''' <summary>
    ''' Counts rows exactly as GetKouteihyouAreaHeight does, so the count times DefaultRowHeight
    ''' equals the grid height.
    ''' </summary>
    Function GetKouteihyouStaffCount(DT_KondateStaffs As DataTable) As Integer
        Dim StaffCount As Integer = 0
        Dim Staffs() As String
        For Each DR As DataRow In DT_KondateStaffs.Rows
            Staffs = DR("Staffs").ToString.Replace(" ", "").Split(",")
            StaffCount += Staffs.Length
        Next
        Return StaffCount
    End Function

    ''' <summary>
    ''' Hit-tests the three grid columns (kondate, staff, time) row by row. Bounds are inclusive, so
    ''' a point on a shared edge goes to the region tested first. A miss returns Nothing, which for
    ''' this structure is a default value with Type None.
    ''' </summary>
    Function GetSelectionSet_fromLocation(location As PointF,
                                          DisplaySet As DisplaySet,
                                          HI As MSP_HinagataInfo) As SelectionSet

        Dim acd As PointF = DisplaySet.GetAbsoluteCoordinates(location, DisplaySet.Offset, DisplaySet.Scale)
        Dim Kondate As String
        Dim StaffRowCount As Integer
        Dim Staffs() As String
        Dim KondateArea_X As Single
        Dim KondateArea_Y As Single
        Dim KondateAreaArea_W As Single
        Dim KondateAreaArea_H As Single
        Dim CurrentStaffArea_X As Single
        Dim CurrentStaffArea_Y As Single
        Dim CurrentStaffArea_W As Single
        Dim CurrentStaffArea_H As Single
        Dim TimeArea_X As Single
        Dim TimeArea_Y As Single
        Dim TimeArea_W As Single
        Dim TimeArea_H As Single

        StaffRowCount = 0
        KondateArea_X = Kouteihyou_X
        KondateArea_Y = Nothing
        KondateAreaArea_W = DefaultKondateWidth
        KondateAreaArea_H = Nothing
        CurrentStaffArea_X = KondateArea_X + KondateAreaArea_W
        CurrentStaffArea_Y = Nothing
        CurrentStaffArea_W = DefaultStaffWidth
        CurrentStaffArea_H = DefaultRowHeight
        TimeArea_X = CurrentStaffArea_X + CurrentStaffArea_W
        TimeArea_Y = Nothing
        ' With the default layout the time column is 1824 − 200 − 128 = 1496 wide.
        TimeArea_W = Kouteihyou_W - DefaultKondateWidth - DefaultStaffWidth
        TimeArea_H = DefaultRowHeight

        ' StaffRowCount runs across every kondate group, giving each staff line a global row index
        ' from the top of the grid.
        For Each DR As DataRow In HI.DT_KondateStaffs.Rows

            Kondate = DR("Kondate").ToString
            Staffs = DR("Staffs").ToString.Replace(" ", "").Split(",")


            ' A kondate group begins below all staff rows of earlier groups and is as tall as its
            ' own staff list.
            KondateArea_Y = Kouteihyou_Y + (StaffRowCount * DefaultRowHeight)
            KondateAreaArea_H = Staffs.Count * DefaultRowHeight
            ' The kondate cell spans the whole group, so it is tested once per group, before its
            ' staff and time cells.
            If KondateArea_X <= acd.X AndAlso acd.X <= KondateArea_X + KondateAreaArea_W AndAlso
                KondateArea_Y <= acd.Y AndAlso acd.Y <= KondateArea_Y + KondateAreaArea_H Then
                Return New SelectionSet With {
                    .Type = SelectionType.Kondate,
                    .Rect = New RectangleF(KondateArea_X, KondateArea_Y, KondateAreaArea_W, KondateAreaArea_H),
                    .KondateID = DR("KondateID").ToString,
                    .KondateName = Kondate,
                    .DR = DR
                }
            End If
            ' Each staff name has its own row holding a staff cell and a time cell at the same Y.
            For i As Integer = 0 To Staffs.Length - 1

                CurrentStaffArea_Y = KondateArea_Y + (DefaultRowHeight * i)
                TimeArea_Y = KondateArea_Y + (DefaultRowHeight * i)
                If CurrentStaffArea_X <= acd.X AndAlso acd.X <= CurrentStaffArea_X + CurrentStaffArea_W AndAlso
                    CurrentStaffArea_Y <= acd.Y AndAlso acd.Y <= CurrentStaffArea_Y + CurrentStaffArea_H Then
                    Return New SelectionSet With {
                        .Type = SelectionType.Staff,
                        .Rect = New RectangleF(CurrentStaffArea_X, CurrentStaffArea_Y, CurrentStaffArea_W, CurrentStaffArea_H),
                        .KondateID = DR("KondateID").ToString,
                        .KondateName = Kondate,
                        .StaffSubIndex = i,
                        .StaffRowIndex = StaffRowCount,
                        .StaffName = Staffs(i),
                        .DR = DR
                    }
                End If
                If TimeArea_X <= acd.X AndAlso acd.X <= TimeArea_X + TimeArea_W AndAlso
                    TimeArea_Y <= acd.Y AndAlso acd.Y <= TimeArea_Y + TimeArea_H Then
                    ' mdCoordinatesTime keeps the exact time under the pointer, while mdStartTime
                    ' is rounded down to the display interval and mdEndTime is one interval later;
                    ' the mm pair starts as a copy of them.
                    Return New SelectionSet With {
                        .Type = SelectionType.Time,
                        .Rect = New RectangleF(TimeArea_X, TimeArea_Y, TimeArea_W, TimeArea_H),
                        .KondateID = DR("KondateID").ToString,
                        .KondateName = Kondate,
                        .StaffSubIndex = i,
                        .StaffRowIndex = StaffRowCount,
                        .StaffName = Staffs(i),
                        .mdCoordinatesX = acd.X,
                        .mdCoordinatesY = acd.Y,
                        .mdCoordinatesTime = GetTime(acd, HI, False),
                        .mdCoordinatesRateY = GetCoordinatesRateY(acd.Y, TimeArea_Y, TimeArea_H),
                        .mdStartTime = GetTime(acd, HI, True),
                        .mdEndTime = .mdStartTime.AddMinutes(HI.TimeDisplayInterval),
                        .mmStartTime = .mdStartTime,
                        .mmEndTime = .mdEndTime,
                        .DR = DR
                    }
                End If

                ' Counted only after both cells of the row are tested, so StaffRowIndex in the
                ' returned set is the row that was hit.
                StaffRowCount += 1
            Next

        Next

        Return Nothing
    End Function

    'For 座標->時刻変換
    Function GetDisplayStartTime(HI As MSP_HinagataInfo) As DateTime
        Return HI.WorkTime_Start
    End Function
    '表示の終了時刻
    Function GetDisplayEndTime(HI As MSP_HinagataInfo) As DateTime
        Return HI.WorkTime_End
    End Function

    ''' <summary>
    ''' Maps X linearly from the time column's left edge (default 48 + 200 + 128 = 376) across its
    ''' width to the work span. Example: span 8:00–17:00 = 540 min, width 1496, X = 1124 gives
    ''' 748/1496 × 540 = 270 min, so 12:30.
    ''' </summary>
    Function GetTime(cd As PointF, HI As MSP_HinagataInfo, IsRoundTimeDisplayInterval As Boolean) As DateTime
        Dim WT_Start As DateTime = GetDisplayStartTime(HI)
        Dim TimeSpan As TimeSpan = GetDisplayEndTime(HI) - WT_Start
        Dim WorkMinutes As Double = TimeSpan.TotalMinutes

        Dim FromLeft As Single = (Kouteihyou_X + DefaultKondateWidth + DefaultStaffWidth)
        Dim TimeAreaWidth As Single = Kouteihyou_W - DefaultKondateWidth - DefaultStaffWidth

        Dim ToMinutes As Double = ((cd.X - FromLeft) / TimeAreaWidth) * WorkMinutes
        ' Int floors, so with a 15-minute interval 272.2 min becomes 270, and a point just left of
        ' the axis (−5 min) becomes −15.
        If IsRoundTimeDisplayInterval Then
            ToMinutes = Int(ToMinutes / HI.TimeDisplayInterval) * HI.TimeDisplayInterval
        End If
        Return WT_Start.AddMinutes(ToMinutes)
    End Function

    ''' <summary>
    ''' Fraction of the row height from the row's top edge, e.g. 30 units into a 120-high row gives
    ''' 0.25; the label code uses it to place a label inside a row.
    ''' </summary>
    Function GetCoordinatesRateY(cd_Y As Single, Time_Y As Single, Time_H As Integer) As Single
        Return (cd_Y - Time_Y) / Time_H
    End Function
    ''' <summary>
    ''' Reverses GetTime (without rounding) and GetCoordinatesRateY. Example with the layout above:
    ''' 12:30 gives X = 376 + 270/540 × 1496 = 1124, and row 2 at rate 0.25 gives Y = 188 + 240 + 30
    ''' = 458.
    ''' </summary>
    Function GetCoordinates_FromTimeAndRateY(StaffRowIndex As Integer, Time As Date, RateY As Single, HI As MSP_HinagataInfo) As PointF
        Dim cdY As Single = Kouteihyou_Y + (StaffRowIndex * DefaultRowHeight)
        Dim cdH As Single = DefaultRowHeight

        Dim WT_Start As DateTime = GetDisplayStartTime(HI)
        Dim TimeSpan As TimeSpan = GetDisplayEndTime(HI) - WT_Start
        Dim WorkMinutes As Double = TimeSpan.TotalMinutes
        Dim TS_RefTime_Start As TimeSpan = Time - WT_Start
        Dim WorkMinutes_RefTime_Start As Double = TS_RefTime_Start.TotalMinutes

        Dim TimeArea_Left As Single = (Kouteihyou_X + DefaultKondateWidth + DefaultStaffWidth)
        Dim TimeArea_W As Single = Kouteihyou_W - DefaultKondateWidth - DefaultStaffWidth

        Dim result As New PointF With {
            .X = TimeArea_Left + (WorkMinutes_RefTime_Start / WorkMinutes) * TimeArea_W,
            .Y = cdY + (cdH * RateY)
        }

        Return result
    End Function

    ''' <summary>
    ''' Places a time block on the same axis as GetTime. The height covers ConcatRowCount rows from
    ''' StaffRowIndex, and the width is the difference of the two mapped X values. Example:
    ''' 9:00–10:30 on an 8:00–17:00 axis starts at 376 + 60/540 × 1496 ≈ 542.2 and is 90/540 × 1496
    ''' ≈ 249.3 wide. An end before the start gives a negative width.
    ''' </summary>
    Function GetRectangle(StaffRowIndex As Integer,
                          ConcatRowCount As Integer,
                          StartTime As Date,
                          EndTime As Date,
                          HI As MSP_HinagataInfo) As RectangleF
        Dim cdY As Single = Kouteihyou_Y + (StaffRowIndex * DefaultRowHeight)
        Dim cdH As Single = DefaultRowHeight * ConcatRowCount


        Dim WT_Start As DateTime = GetDisplayStartTime(HI)
        Dim TimeSpan As TimeSpan = GetDisplayEndTime(HI) - WT_Start
        Dim WorkMinutes As Double = TimeSpan.TotalMinutes

        Dim TS_StartTime As TimeSpan = StartTime - WT_Start
        Dim StartTimeIndex As Double = TS_StartTime.TotalMinutes

        Dim EndTimeIndex As Double = (EndTime - WT_Start).TotalMinutes

        Dim FromLeft As Single = (Kouteihyou_X + DefaultKondateWidth + DefaultStaffWidth)
        Dim TimeAreaWidth As Single = Kouteihyou_W - DefaultKondateWidth - DefaultStaffWidth

        Dim cdStartX As Single = FromLeft + (StartTimeIndex / WorkMinutes) * TimeAreaWidth
        Dim cdWidth As Single = (EndTimeIndex / WorkMinutes * TimeAreaWidth) - (StartTimeIndex / WorkMinutes * TimeAreaWidth)

        Return New RectangleF(cdStartX, cdY, cdWidth, cdH)
    End Function

    ''' <summary>
    ''' SelectionSet is a structure, so ByRef is what lets the caller's copy change; only the mm
    ''' times are moved to the slot under the pointer, and the md times set at selection stay as
    ''' they were.
    ''' </summary>
    Sub SetSelectionSet_fromLocation(location As PointF,
                                          DisplaySet As DisplaySet,
                                          HI As MSP_HinagataInfo,
                                     ByRef SelectionSet As SelectionSet)

        Dim acd As PointF = DisplaySet.GetAbsoluteCoordinates(location, DisplaySet.Offset, DisplaySet.Scale)
        Dim StartTime = GetTime(acd, HI, True)
        Dim EndTime = StartTime.AddMinutes(HI.TimeDisplayInterval)
        SelectionSet.mmStartTime = StartTime
        SelectionSet.mmEndTime = EndTime
    End Sub

    Function GetSelectionSet_KouteiLabelFromLocation(location As PointF, DisplaySet As DisplaySet, HI As MSP_HinagataInfo) As SelectionSet
        Dim acd As PointF = DisplaySet.GetAbsoluteCoordinates(location, DisplaySet.Offset, DisplaySet.Scale)
        ' Rows are tested in the order Select returns them, so where labels overlap the first row
        ' in that order is selected.
        Dim DRs() As DataRow = StartUp.MSP.KTH.KouteihyouLabels.DT_KouteiLabels.Select
        For Each DR As DataRow In DRs
            ' The raw location is passed because the callee converts it to sheet coordinates
            ' itself.
            Dim selSet As SelectionSet = GetSelectionSet_KouteiLabelFromDataRow(DR, location, DisplaySet, HI)
            ' A miss comes back as Nothing, which for this structure reads as Type None, so
            ' testing Type covers both cases.
            If selSet.Type = SelectionType.LabelItem Then
                Return selSet
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The label's top-left is rebuilt from its stored time, row index and row rate, and the
    ''' label's size comes from the row. LabelType in the matching definition row chooses an ellipse
    ''' or rectangle test; a missing definition or any other type is never hit.
    ''' </summary>
    Function GetSelectionSet_KouteiLabelFromDataRow(DR_KouteiLabel As DataRow, Location As PointF, DisplaySet As DisplaySet, HI As MSP_HinagataInfo) As SelectionSet
        Dim acd As PointF = DisplaySet.GetAbsoluteCoordinates(Location, DisplaySet.Offset, DisplaySet.Scale)

        Dim DefID As String = DR_KouteiLabel("DefineID").ToString
        Dim CoordinatesTime As Date = CDate(DR_KouteiLabel("CoordinatesTime"))
        Dim CoordinatesRateY As Single = CSng(DR_KouteiLabel("CoordinatesRateY"))
        Dim LabelWidth As Single = CSng(DR_KouteiLabel("LabelWidth"))
        Dim LabelHeight As Single = CSng(DR_KouteiLabel("LabelHeight"))
        Dim StaffRowIndex As Integer = CInt(DR_KouteiLabel("StaffRowIndex"))

        Dim PosLoc As PointF = StartUp.MSP.KTH.KouteihyouArea.GetCoordinates_FromTimeAndRateY(StaffRowIndex, CoordinatesTime, CoordinatesRateY, HI)

        Dim DR_LabelDefine As DataRow = StartUp.MSP.KTH.LabelDefine.DT_LabelDefine.Rows.Find(DefID)
        If Not IsNothing(DR_LabelDefine) Then
            Dim LabelType As String = DR_LabelDefine("LabelType").ToString
            Select Case LabelType
                Case "楕円"
                    ' The ellipse is inscribed in the label box: centred in it, with radii of half
                    ' the width and half the height.
                    Dim cx As Single = PosLoc.X + (LabelWidth / 2)
                    Dim cy As Single = PosLoc.Y + (LabelHeight / 2)
                    Dim xRadius As Single = LabelWidth / 2
                    Dim yRadius As Single = LabelHeight / 2

                    If General_RegionDetection.IsPointInEllipse(acd.X, acd.Y, cx, cy, xRadius, yRadius) Then
                        Return New SelectionSet With {.Type = SelectionType.LabelItem,
                            .StaffRowIndex = StaffRowIndex,
                            .Rect = New RectangleF(PosLoc.X, PosLoc.Y, LabelWidth, LabelHeight),
                            .OffsetSize = New SizeF(PosLoc.X - acd.X, PosLoc.Y - acd.Y),
                            .DR = DR_KouteiLabel
                        }
                    End If
                Case "四角形"
                    If General_RegionDetection.IsPointInRectangle(acd.X, acd.Y, PosLoc.X, PosLoc.Y, LabelWidth, LabelHeight) Then
                        Return New SelectionSet With {.Type = SelectionType.LabelItem,
                            .StaffRowIndex = StaffRowIndex,
                            .Rect = New RectangleF(PosLoc.X, PosLoc.Y, LabelWidth, LabelHeight),
                            .OffsetSize = New SizeF(PosLoc.X - acd.X, PosLoc.Y - acd.Y),
                            .DR = DR_KouteiLabel
                        }
                    End If
            End Select
        End If


        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the same box the hit test uses, without testing any point.
    ''' </summary>
    Public Function GetKouteiLabelRect(DR_KouteiLabel As DataRow, HI As MSP_HinagataInfo) As RectangleF
        Dim StaffRowIndex As Integer = CInt(DR_KouteiLabel("StaffRowIndex"))
        Dim CoordinatesTime As Date = CDate(DR_KouteiLabel("CoordinatesTime"))
        Dim CoordinatesRateY As Single = CSng(DR_KouteiLabel("CoordinatesRateY"))
        Dim PosLoc As PointF = GetCoordinates_FromTimeAndRateY(StaffRowIndex, CoordinatesTime, CoordinatesRateY, HI)
        Dim LabelWidth As Single = CSng(DR_KouteiLabel("LabelWidth"))
        Dim LabelHeight As Single = CSng(DR_KouteiLabel("LabelHeight"))
        Return New RectangleF(PosLoc.X, PosLoc.Y, LabelWidth, LabelHeight)
    End Function

    ''' <summary>
    ''' Unlike the other hit tests, a miss returns a set with Type None, StaffRowIndex −1 and every
    ''' time set to the rounded pointer time, not Nothing.
    ''' </summary>
    Function GetSelectionSet_KouteiItemFromLocation(location As PointF, DisplaySet As DisplaySet, HI As MSP_HinagataInfo) As SelectionSet
        Dim acd As PointF = DisplaySet.GetAbsoluteCoordinates(location, DisplaySet.Offset, DisplaySet.Scale)
        ' Matching uses the time rounded down to the interval, so with a 15-minute interval a
        ' click at 9:10 is tested as 9:00 and misses an item that starts at 9:05.
        Dim LocTime As Date = GetTime(acd, HI, True)
        Dim LocY As Integer = GetStaffRowIndex(location, DisplaySet)

        Dim DRs() As DataRow = StartUp.MSP.KTH.KouteihyouItems.DT_KouteiItems.Select

        Dim ssOut As New SelectionSet With {.Type = SelectionType.None, .KondateID = "", .StaffRowIndex = -1, .ConcatRowCount = 0, .mdStartTime = LocTime, .mdEndTime = LocTime, .mmStartTime = LocTime, .mmEndTime = LocTime, .DR = Nothing}

        For Each DR As DataRow In DRs
            ' Start is inclusive and end exclusive, so of two back-to-back items the point at
            ' their shared time belongs to the later one.
            If DR("StartTime") <= LocTime AndAlso LocTime < DR("EndTime") Then
                Dim StaffRowIndex As Integer = CInt(DR("StaffRowIndex"))
                Dim ConcatRowCount As Integer = CInt(DR("ConcatRowCount"))
                ' An item covers ConcatRowCount rows from its StaffRowIndex, e.g. index 2 with
                ' count 3 covers rows 2, 3 and 4.
                If StaffRowIndex <= LocY AndAlso LocY <= StaffRowIndex + ConcatRowCount - 1 Then
                    Dim StartTime As Date = CDate(DR("StartTime"))
                    Dim EndTime As Date = CDate(DR("EndTime"))
                    With ssOut
                        .Type = SelectionType.KouteiItem
                        .KondateID = DR("KondateID").ToString
                        .StaffRowIndex = CInt(DR("StaffRowIndex"))
                        .ConcatRowCount = ConcatRowCount
                        .mdStartTime = StartTime
                        .mdEndTime = EndTime

                        .mmStartTime = StartTime
                        .mmEndTime = EndTime

                        .Rect = GetRectangle(StaffRowIndex, ConcatRowCount, StartTime, EndTime, HI)
                        .DR = DR
                    End With
                    Return ssOut
                End If


            End If
        Next

        Return ssOut
    End Function

    ''' <summary>
    ''' Returns the single display-interval slot under the pointer, start rounded down as in
    ''' GetTime.
    ''' </summary>
    Function GetTimeRange(location As PointF, DisplaySet As DisplaySet, HI As MSP_HinagataInfo) As DateTime()
        Dim acd As PointF = DisplaySet.GetAbsoluteCoordinates(location, DisplaySet.Offset, DisplaySet.Scale)
        Dim StartTime As DateTime = GetTime(acd, HI, True)
        Dim EndTime As DateTime = StartTime.AddMinutes(HI.TimeDisplayInterval)
        Return {StartTime, EndTime}
    End Function

    Function GetSelectionSet_KondateFromLocation(location As PointF,
                                          DisplaySet As DisplaySet,
                                          HI As MSP_HinagataInfo) As SelectionSet


        Return Nothing
    End Function

    ''' <summary>
    ''' Inclusive test on the box set by SetArea; only Type and Rect are filled.
    ''' </summary>
    Function GetSelectionSet_PointBoxFromLocation(location As PointF, DisplaySet As DisplaySet, HI As MSP_HinagataInfo) As SelectionSet
        Dim acd As PointF = DisplaySet.GetAbsoluteCoordinates(location, DisplaySet.Offset, DisplaySet.Scale)
        If PointBox_X <= acd.X AndAlso acd.X <= PointBox_X + PointBox_W AndAlso
            PointBox_Y <= acd.Y AndAlso acd.Y <= (PointBox_Y + PointBox_H) Then
            Return New SelectionSet With {.Type = SelectionType.PointBox, .Rect = PointBoxRect}
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Int floors the offset from the grid top, e.g. 250 below it gives 250/120 = 2.08, so row 2;
    ''' points above the grid give negative rows.
    ''' </summary>
    Function GetStaffRowIndex(location As PointF, DisplaySet As DisplaySet) As Integer
        Dim acd As PointF = DisplaySet.GetAbsoluteCoordinates(location, DisplaySet.Offset, DisplaySet.Scale)
        Return Int((acd.Y - Kouteihyou_Y) / DefaultRowHeight)
    End Function

    ''' <summary>
    ''' Value type: copies are independent, and a Nothing return is a default instance whose Type is
    ''' None.
    ''' </summary>
    Structure SelectionSet
        Dim Rect As RectangleF
        Dim Type As SelectionType

        '######################################
        '工程表エリア
        'Kondate
        '======================================
        Dim KondateID As String
        Dim KondateName As String
        Dim StaffSubIndex As Integer
        Dim StaffRowIndex As Integer
        Dim ConcatRowCount As Integer
        Dim StaffName As String
        Dim mdCoordinatesX As Single
        Dim mdCoordinatesY As Single
        Dim mdCoordinatesTime As Date
        Dim mdCoordinatesRateY As Single
        Dim mdStartTime As Date
        Dim mdEndTime As Date
        Dim mmStartTime As Date
        Dim mmEndTime As Date
        Dim OffsetSize As SizeF
        '項目
        Dim DR As DataRow
        '--------------------------------------
    End Structure
    ''' <summary>
    ''' None is the first member and therefore the default value, which an unset or Nothing
    ''' SelectionSet carries.
    ''' </summary>
    Enum SelectionType
        None
        Kondate
        Staff
        Time
        PointBox
        KouteiItem
        LabelItem
        CapacityDefine
        StaffDefine
        StaffRow
    End Enum


End Class
