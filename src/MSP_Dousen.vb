''' <summary>
''' Stores dousen geometry in two DataTables. DT_Dousen has one row per dousen, keyed by ID, with a
''' DefineID link, a ZOrder and a cached bounding box. DT_Point holds the points, keyed by their own
''' ID and ordered by Index within each DousenID. Inserting at a position or deleting a point
''' renumbers Index within that dousen. Adding, deleting, copying or moving points ends with
''' SetDousenRect, so the cached box follows the points. SendToBack and BringToFlont renumber ZOrder
''' to 0..n-1. CopyDataRows pulls one kondate's rows from another MealServicePlanner.
''' DeleteUnrelationalDatas drops rows whose DefineID is outside a given set.
''' </summary>
Public Class MSP_Dousen

    Public Enum DefineType
        Kondate
        Shokuzai
    End Enum

    Public DT_Dousen As DataTable
    Public DT_Point As DataTable

    Public Const ExtDousen As String = "dsn"
    Public Const tblDousen As String = "Dousen"
    Public Const clmID As String = "ID"
    Public Const clmDefineID As String = "DefineID"
    Public Const clmDefineType As String = "DefineType"
    Public Const clmZOrder As String = "ZOrder"
    Public Const clmX As String = "X"
    Public Const clmY As String = "Y"
    Public Const clmWidth As String = "Width"
    Public Const clmHeight As String = "Height"

    Public Const extPoint As String = "dspt"
    Public Const tblPoint As String = "DousenPoint"
    Public Const clmPoint_DousenID As String = "DousenID"
    ''' <summary>
    ''' The point table reuses the column names ID, X and Y. Code below reads "ID", "X" and "Y" by
    ''' literal name and depends on these values.
    ''' </summary>
    Public Const clmPoint_ID As String = clmID
    Public Const clmPoint_Index As String = "Index"
    Public Const clmPoint_X As String = clmX
    Public Const clmPoint_Y As String = clmY

    ''' <summary>
    ''' Both tables exist right after construction, so rows can be added without calling Initialize
    ''' first.
    ''' </summary>
    Public Sub New()
        CreateTable_Dousen()
        CreateTable_DousenPoint()
    End Sub
    ''' <summary>
    ''' Disposes and rebuilds both tables. Any DataRow or table reference taken earlier belongs to
    ''' the discarded tables afterwards.
    ''' </summary>
    Public Sub Initialize()
        If Not IsNothing(DT_Dousen) Then
            DT_Dousen.Dispose()
            DT_Dousen = Nothing
        End If
        If Not IsNothing(DT_Point) Then
            DT_Point.Dispose()
            DT_Point = Nothing
        End If
        CreateTable_Dousen()
        CreateTable_DousenPoint()
    End Sub

#Region "DT_Dousen"

    Public Sub CreateTable_Dousen()

        DT_Dousen = New DataTable(tblDousen)

        SetDC_Dousen(DT_Dousen)

    End Sub

    Public Sub SetDC_Dousen(ByRef DT As DataTable)

        Dim DC As DataColumn
        Dim DCS(0) As DataColumn

        DC = New DataColumn(clmID, GetType(String))
        DT.Columns.Add(DC)
        DCS(0) = DC
        ' ID is the primary key. This lets Rows.Find look up a dousen by ID and makes Rows.Add
        ' reject a duplicate ID.
        DT.PrimaryKey = DCS

        DC = New DataColumn(clmDefineID, GetType(String))
        ' With these defaults, a bare NewRow already has an empty DefineID, type Kondate, ZOrder 0
        ' and a zero box.
        DC.DefaultValue = ""
        DT.Columns.Add(DC)

        DC = New DataColumn(clmDefineType, GetType(DefineType))
        DC.DefaultValue = DefineType.Kondate
        DT.Columns.Add(DC)

        DC = New DataColumn(clmZOrder, GetType(Integer))
        DC.DefaultValue = 0
        DT.Columns.Add(DC)

        DC = New DataColumn(clmX, GetType(Single))
        DC.DefaultValue = 0
        DT.Columns.Add(DC)

        DC = New DataColumn(clmY, GetType(Single))
        DC.DefaultValue = 0
        DT.Columns.Add(DC)

        DC = New DataColumn(clmWidth, GetType(Single))
        DC.DefaultValue = 0
        DT.Columns.Add(DC)

        DC = New DataColumn(clmHeight, GetType(Single))
        DC.DefaultValue = 0
        DT.Columns.Add(DC)


    End Sub

    Public Sub RemoveDousen(ByVal DR_Dousen As DataRow)

        If IsNothing(DR_Dousen) = False Then

            ' Points are removed first so none is left tied to a removed dousen. Their
            ' SetDousenRect call still finds the row and zeroes its box just before the row is
            ' removed.
            RemoveDousenPoint(DR_Dousen.Item(clmID).ToString)

            DT_Dousen.Rows.Remove(DR_Dousen)

        End If

    End Sub

    Public Sub RemoveDousen(ByVal tgtDousenID As String)

        Dim DR_Dousen As DataRow = DT_Dousen.Rows.Find(tgtDousenID)

        If IsNothing(DR_Dousen) = False Then

            ' Same order as the DataRow overload. An unknown ID does nothing.
            RemoveDousenPoint(tgtDousenID)

            DT_Dousen.Rows.Remove(DR_Dousen)

        End If


    End Sub

    ''' <summary>
    ''' TgtDousenID as passed is discarded and replaced by a fresh ID, which is handed back to the caller.
    ''' </summary>
    Public Sub CopyDousen(ByVal srcDousenID As String, ByRef TgtDousenID As String)

        ' If no row has srcDousenID, nothing is added and TgtDousenID keeps the caller's value.
        Dim DR_src As DataRow = DT_Dousen.Rows.Find(srcDousenID)

        If IsNothing(DR_src) = False Then

            Dim DR_tgt As DataRow = DT_Dousen.NewRow

            For index As Integer = 0 To DR_src.Table.Columns.Count - 1

                If DR_src.Table.Columns(index).ColumnName = clmID Then

                    srcDousenID = DR_src.Item(clmID)
                    TgtDousenID = GetNewDousenID()
                    DR_tgt(index) = TgtDousenID

                    ' Points are copied before DR_tgt joins the table. SetDousenRect inside
                    ' CopyDousenPoint therefore finds no target row, and the box copied from the
                    ' source stays. The box still fits because the points are copied unchanged.
                    CopyDousenPoint(srcDousenID, TgtDousenID)

                Else

                    ' Every other column, including ZOrder and the box, is copied as is, so the
                    ' copy shares its source's ZOrder until reordered.
                    DR_tgt(index) = DR_src(index)

                End If

            Next

            DT_Dousen.Rows.Add(DR_tgt)

        End If

    End Sub

#End Region

#Region "DT_DousenPoint"

    Public Sub CreateTable_DousenPoint()

        DT_Point = New DataTable(tblPoint)

        SetDC_DousenPoint(DT_Point)

    End Sub

    Public Sub SetDC_DousenPoint(ByRef DT As DataTable)

        Dim DC As DataColumn
        Dim DCS(0) As DataColumn

        DC = New DataColumn(clmPoint_DousenID, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmPoint_ID, GetType(String))
        DT.Columns.Add(DC)

        DCS(0) = DC
        DT.PrimaryKey = DCS

        DC = New DataColumn(clmPoint_Index, GetType(Integer))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmPoint_X, GetType(Single))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmPoint_Y, GetType(Single))
        DT.Columns.Add(DC)

    End Sub

    Public Function GetNewDousenID() As String

        Return "DSN_" & General.GetID()

    End Function

    Public Function GetNewPointID() As String

        Return "DSP_" & General.GetID()

    End Function

    Public Sub AddDousenPoint(ByVal DousenID As String, ByVal InsertIndex As Integer, ByVal cd As PointF)

        ' The points are sorted by Index, so DRs(id) is the id-th point in drawing order, whatever
        ' numbers are stored.
        Dim DRs() As DataRow = DT_Point.Select("[" & clmPoint_DousenID & "] = '" & DousenID & "'", "[" & clmPoint_Index & "] ASC")
        Dim DR_Point As DataRow
        Dim NewIndex As Integer

        ' Example with points indexed 0..3: InsertIndex 1 renumbers them to 0,2,3,4 and the new
        ' point takes 1; InsertIndex 3 puts it before the last point. 4 or more appends at 4. -1
        ' appends after the highest Index without renumbering.
        If DRs.Length = 0 Then
            NewIndex = 0
        ElseIf InsertIndex = -1 Then
            ' Uses the last point's stored Index, so gaps such as 0,1,5 give 6 and stay in place.
            NewIndex = DRs(DRs.Length - 1)(clmPoint_Index) + 1
        ElseIf InsertIndex < DRs.Length Then

            ' Points before InsertIndex get their position and the rest get position plus one.
            ' This also closes any earlier gaps while making room.
            For id As Integer = 0 To DRs.Length - 1
                If id < InsertIndex Then
                    DRs(id).Item(clmPoint_Index) = id
                Else
                    DRs(id).Item(clmPoint_Index) = id + 1
                End If
            Next

            NewIndex = InsertIndex
        Else
            NewIndex = DRs.Length
        End If

        DR_Point = DT_Point.NewRow
        DR_Point.Item(clmPoint_DousenID) = DousenID
        DR_Point.Item(clmPoint_ID) = GetNewPointID()
        DR_Point.Item(clmPoint_Index) = NewIndex
        DR_Point.Item(clmPoint_X) = cd.X
        DR_Point.Item(clmPoint_Y) = cd.Y
        DT_Point.Rows.Add(DR_Point)

        ' The new point may widen the box, so the box is recomputed from all points.
        SetDousenRect(DousenID)

    End Sub

    Public Sub DeletedousenPoint(ByVal dousenID As String, ByVal PointID As String)

        ' The point is found by its own ID. dousenID is used only for renumbering, the removal
        ' check and the box.
        Dim DR_Point As DataRow = DT_Point.Rows.Find(PointID)

        If IsNothing(DR_Point) = False Then

            DT_Point.Rows.Remove(DR_Point)

            Dim DRs() As DataRow
            DRs = DT_Point.Select("[" & clmPoint_DousenID & "] = '" & dousenID & "'", "[" & clmPoint_Index & "] ASC")

            If DRs.Length > 0 Then
                ' The remaining points are renumbered in their old order. For example, deleting
                ' Index 1 of 0,1,2,3 leaves 0,1,2.
                For id As Integer = 0 To DRs.Length - 1
                    DRs(id).Item(clmPoint_Index) = id
                Next
            Else
                ' A dousen with no points left is removed entirely. The SetDousenRect call below
                ' then finds no row and does nothing.
                RemoveDousen(dousenID)
            End If

        End If

        SetDousenRect(dousenID)

    End Sub

    Public Sub RemoveDousenPoint(ByVal DR_Point As DataRow)
        Dim DousenID As String = DR_Point.Item(clmPoint_DousenID)
        Dim PointID As String = DR_Point.Item(clmPoint_ID)
        ' Going through DeletedousenPoint means the rest are renumbered and the dousen is removed
        ' if this was its last point.
        DeletedousenPoint(DousenID, PointID)

    End Sub

    Public Sub RemoveDousenPoint(ByVal tgtDousenID As String)

        ' Removes every point of the dousen but keeps the dousen row. SetDousenRect then sets its
        ' box to 0,0,0,0.
        Dim DRs() As DataRow = DT_Point.Select("[" & clmPoint_DousenID & "] = '" & tgtDousenID & "'")

        For Each DR_Point As DataRow In DRs

            DT_Point.Rows.Remove(DR_Point)

        Next

        SetDousenRect(tgtDousenID)

    End Sub

    Public Sub CopyDousenPoint(ByVal srcDousenID As String, ByVal tgtDousenID As String)

        Dim DRs() As DataRow = DT_Point.Select("[" & clmPoint_DousenID & "] = '" & srcDousenID & "'", "[" & clmPoint_Index & "] ASC")

        For Each DR_src As DataRow In DRs

            Dim DR_Point As DataRow = DT_Point.NewRow

            ' ItemArray keeps Index, X and Y, so the copy has the same shape and order. Only
            ' DousenID and the point ID are replaced.
            DR_Point.ItemArray = DR_src.ItemArray

            DR_Point.Item(clmPoint_DousenID) = tgtDousenID
            DR_Point.Item(clmPoint_ID) = GetNewPointID()

            DT_Point.Rows.Add(DR_Point)

        Next

        SetDousenRect(tgtDousenID)

    End Sub

#End Region

    Public Sub SetDousenRect(ByVal DousenID As String)

        Dim DR_Dsn As DataRow = DT_Dousen.Rows.Find(DousenID)
        ' An unknown ID leaves everything unchanged.
        If IsNothing(DR_Dsn) Then Exit Sub

        Dim rc As RectangleF = GetDousenRect(DousenID)
        DR_Dsn.Item(clmX) = rc.X
        DR_Dsn.Item(clmY) = rc.Y
        DR_Dsn.Item(clmWidth) = rc.Width
        DR_Dsn.Item(clmHeight) = rc.Height

    End Sub

    Public Function GetDousenRect(ByVal DousenID As String) As RectangleF

        ' The empty RectangleF (0,0,0,0) is returned when the dousen or its points are missing.
        GetDousenRect = Nothing

        Dim DR_Dsn As DataRow = DT_Dousen.Rows.Find(DousenID)
        If IsNothing(DR_Dsn) Then Exit Function
        DousenID = DR_Dsn.Item(clmID)

        Dim DRs() As DataRow = DT_Point.Select("[" & clmPoint_DousenID & "]='" & DousenID & "'", "[" & clmPoint_Index & "] ASC")
        If DRs.Length = 0 Then Exit Function

        Dim x As Single, y As Single
        ' Starting from the extreme Single values lets the first point set all four bounds.
        Dim MinX As Single = Single.MaxValue, MinY As Single = Single.MaxValue
        Dim MaxX As Single = Single.MinValue, MaxY As Single = Single.MinValue

        For Each DR_Point As DataRow In DRs

            x = DR_Point.Item(clmPoint_X)
            y = DR_Point.Item(clmPoint_Y)

            If MinX > x Then MinX = x
            If MinY > y Then MinY = y
            If MaxX < x Then MaxX = x
            If MaxY < y Then MaxY = y

        Next

        ' For example, points (10,20), (30,5) and (25,12) give X 10, Y 5, Width 20 and Height 15.
        ' A single point gives width and height 0.
        GetDousenRect.X = MinX
        GetDousenRect.Y = MinY
        GetDousenRect.Width = MaxX - MinX
        GetDousenRect.Height = MaxY - MinY

    End Function

    Public Sub SendToBack(ByVal DousenID As String)

        Dim ZOrder As Integer = 0
        ' The current order is captured before any value changes, lowest ZOrder first, with ID
        ' breaking ties.
        Dim DRs() As DataRow = DT_Dousen.Select("", "[" & clmZOrder & "] ASC,[" & clmID & "] ASC")

        Dim DR_tgt As DataRow = DT_Dousen.Rows.Find(DousenID)
        If IsNothing(DR_tgt) = False Then

            ' The target becomes 0 and the rest follow in their old order. For example, sending C
            ' back from A0,B1,C2 gives C0,A1,B2. An unknown ID only renumbers the rest from 0.
            DR_tgt(clmZOrder) = ZOrder
            ZOrder += 1

        End If

        For Each DR As DataRow In DRs
            If DR("ID").ToString = DousenID Then Continue For
            DR(clmZOrder) = ZOrder
            ZOrder += 1
        Next

    End Sub

    Public Sub BringToFlont(ByVal DousenID As String)

        Dim ZOrder As Integer = 0
        Dim DRs() As DataRow = DT_Dousen.Select("", "[" & clmZOrder & "] ASC,[" & clmID & "] ASC")

        ' The others are packed into 0..n-2 in their old order and the target takes n-1. For
        ' example, bringing A forward from A0,B1,C2 gives B0,C1,A2.
        For Each DR As DataRow In DRs
            If DR("ID").ToString = DousenID Then Continue For
            DR(clmZOrder) = ZOrder
            ZOrder += 1
        Next

        Dim DR_tgt As DataRow = DT_Dousen.Rows.Find(DousenID)
        If IsNothing(DR_tgt) = False Then
            DR_tgt(clmZOrder) = ZOrder
        End If

    End Sub

    Public Sub CopyDataRows(ByVal souceMSP As MealServicePlanner _
                            , ByVal targetKondateID As String)

        '依存関係の確認
        'このクラスを利用している他クラスは以下の３つ
        'クラス　　データ名
        'OKZ        Kondate.ID
        'DSZ_Kondate DousenKondate.Kondate_ID
        'DSZ_Shokuzai DousenShokuzai.Shokuzai_ID>>Zairyo_ID>>Shokuzai.ID

        Dim srcDT As DataTable = souceMSP.DSZ.Dousen.DT_Dousen
        Dim tgtDT As DataTable = DT_Dousen

        Dim DRs() As DataRow
        Dim TgtDR As DataRow
        Dim tgtID As String

        '献立行の複製を設置
        DRs = srcDT.Select("[" & MSP_Dousen.clmDefineID & "] = '" & targetKondateID & "'")
        For Each SrcDR As DataRow In DRs

            TgtDR = tgtDT.NewRow

            TgtDR.ItemArray = SrcDR.ItemArray

            tgtDT.Rows.Add(TgtDR)

            '献立行に定義された同じように、結び付いている情報も複製する
            CopyDataRows_Point(souceMSP, TgtDR(MSP_Dousen.clmID).ToString)

        Next

        '材料行を配置
        DRs = souceMSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Select("[Shokuzai_KondateID] = '" & targetKondateID & "'")

        ' DRs is reassigned inside this loop, but For Each already holds the shokuzai array, so
        ' the outer iteration is not affected.
        For Each DR_Shokuzai As DataRow In DRs

            tgtID = DR_Shokuzai("Shokuzai_ID").ToString

            DRs = srcDT.Select("[" & MSP_Dousen.clmDefineID & "] = '" & tgtID & "'")

            '同じ献立行に結びつけられている材料行を配置
            For Each SrcDR As DataRow In DRs

                TgtDR = tgtDT.NewRow

                TgtDR.ItemArray = SrcDR.ItemArray

                tgtDT.Rows.Add(TgtDR)

                '材料行に定義された同じように、結び付いている情報も複製する
                CopyDataRows_Point(souceMSP, TgtDR(MSP_Dousen.clmID).ToString)

            Next
        Next

    End Sub

    Public Sub CopyDataRows_Point(ByVal souceMSP As MealServicePlanner _
                                  , ByVal tgtDousenID As String)

        'クラス名　　参照テーブル　　一致データ名
        'MSP_Dousen  DousenPoint     DosenID

        Dim DRs() As DataRow
        Dim tgtDT As DataTable
        Dim TgtDR As DataRow

        ' Rows were copied with their IDs, so tgtDousenID is also the source dousen's ID. The
        ' points keep their IDs, Index and coordinates, and the box copied with the dousen row is
        ' not recomputed.
        DRs = souceMSP.DSZ.Dousen.DT_Point.Select("[" & MSP_Dousen.clmPoint_DousenID & "] = '" & tgtDousenID & "'")
        tgtDT = DT_Point

        For Each SrcDR As DataRow In DRs

            TgtDR = tgtDT.NewRow

            TgtDR.ItemArray = SrcDR.ItemArray

            tgtDT.Rows.Add(TgtDR)

        Next

    End Sub

    Public Function getMaxCoordinates() As PointF

        Dim x As Single, y As Single
        Dim MaxX As Single = Single.MinValue, MaxY As Single = Single.MinValue

        ' Scans the points of every dousen. With no points it returns (Single.MinValue,
        ' Single.MinValue).
        For Each DR As DataRow In DT_Point.Rows

            x = DR.Item("X")
            y = DR.Item("Y")

            If MaxX < x Then MaxX = x
            If MaxY < y Then MaxY = y

        Next

        Return New PointF(MaxX, MaxY)

    End Function

    Public Function getMinCoordinates() As PointF

        Dim x As Single, y As Single
        Dim MinX As Single = Single.MaxValue, MinY As Single = Single.MaxValue

        ' With no points this returns (Single.MaxValue, Single.MaxValue).
        For Each DR As DataRow In DT_Point.Rows

            x = DR.Item("X")
            y = DR.Item("Y")

            If MinX > x Then MinX = x
            If MinY > y Then MinY = y

        Next

        Return New PointF(MinX, MinY)

    End Function

    Public Sub DeleteUnrelationalDatas(ByVal hsTargetID As HashSet(Of String))

        Dim DR As DataRow

        '対応する献立行のない材料行 のデータを削除する
        For index As Integer = DT_Dousen.Rows.Count - 1 To 0 Step -1

            ' Walking from the end keeps the indices of rows not yet visited stable while rows are
            ' removed.
            DR = DT_Dousen.Rows(index)

            ' For example, with {"K1"} in the set, a row whose DefineID is "K2" is removed.
            If hsTargetID.Contains(DR.Item(clmDefineID).ToString) = False Then

                DT_Dousen.Rows.Remove(DR)
                DR.Delete()

            End If

        Next

        '対応する道線行のない道線ポイント のデータを削除する
        For index As Integer = DT_Point.Rows.Count - 1 To 0 Step -1

            ' This pass runs after the dousen pass, so points of dousen removed just above are
            ' dropped too.
            DR = DT_Point.Rows(index)

            If IsNothing(DT_Dousen.Rows.Find(DR.Item(clmPoint_DousenID).ToString)) Then

                DT_Point.Rows.Remove(DR)
                DR.Delete()

            End If

        Next

    End Sub

    Public Sub MoveDousen(ByVal DousenID As String, ByVal MoveValue As SizeF)

        Dim DR_Dsn As DataRow = DT_Dousen.Rows.Find(DousenID)

        MoveDousen(DR_Dsn, MoveValue)

    End Sub

    Public Sub MoveDousen(ByVal DR_Dousen As DataRow, ByVal MoveValue As SizeF)

        Dim DousenID As String = DR_Dousen.Item(clmID)

        Dim StrSQL As String = "[" & clmPoint_DousenID & "] = '" & DousenID & "'"
        Dim DRs() As DataRow = DT_Point.Select(StrSQL)

        For Each DR_Point As DataRow In DRs

            ' Passing False defers the box update until every point has moved, so the box is
            ' computed once.
            MoveDousenPoint(DR_Point, MoveValue, False)

        Next

        SetDousenRect(DousenID)

    End Sub

    Public Sub MoveDousenPoint(ByRef DR_Point As DataRow, ByVal MoveValue As SizeF, ByVal IsSetDousenRect As Boolean)

        ' For example, X 10 and Y 8 moved by a SizeF of 5 and -3 become 15 and 5.
        DR_Point.Item(clmPoint_X) = DR_Point.Item(clmPoint_X) + MoveValue.Width
        DR_Point.Item(clmPoint_Y) = DR_Point.Item(clmPoint_Y) + MoveValue.Height

        ' True recomputes the box at once. MoveDousen passes False and recomputes after its loop.
        If IsSetDousenRect Then

            SetDousenRect(DR_Point.Item(clmPoint_DousenID).ToString)

        End If


    End Sub
End Class
