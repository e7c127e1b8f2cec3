''' <summary>
''' Holds label placements of the schedule in a DataTable keyed by LabelID. Each row ties a DefineID
''' and a KondateID to a staff slot, a row, a time coordinate, a vertical rate and a width and
''' height. The constructor and Initialize both build the empty table through CreateTable and SetDC.
''' AddDataRow, CopyDataRows and CopyLabel add rows, RemoveDataRow and DeleteUnrelationalDatas drop
''' them, and SetStaffRowIndex and UpdateDateTime rewrite rows in place. CopyLabel and the date and
''' row lookups read shared state on StartUp.MSP.KTH.
''' </summary>
Public Class MSP_KouteihyouLabels
    '工程ラベル
    Public DT_KouteiLabels As System.Data.DataTable                  '工程ラベル

    ' テーブル定義

    Public Const ExtKouteiLabels As String = "klbl"
    Public Const tblKouteiLabels As String = "KouteiLabels"   '工程ラベルテーブル
    ''' <summary>
    ''' Primary key; AddDataRow and CopyLabel fill it with "KLB_" followed by GetID().
    ''' </summary>
    Public Const clmLabelID As String = "LabelID"
    Public Const clmDefineID As String = "DefineID"
    Public Const clmKondateID As String = "KondateID"               '献立ID
    Public Const clmStaffSubIndex As String = "StaffSubIndex"       '人員No
    Public Const clmStaffRowIndex As String = "StaffRowIndex"       '行No
    ''' <summary>
    ''' The horizontal position is stored as a DateTime; UpdateDateTime moves only its date and
    ''' keeps the time of day.
    ''' </summary>
    Public Const clmCoordinatesTime As String = "CoordinatesTime"
    ''' <summary>
    ''' CopyLabel fills this from SelectionSet.mdCoordinatesRateY.
    ''' </summary>
    Public Const clmCoordinatesRateY As String = "CoordinatesRateY"
    Public Const clmLabelWidth As String = "LabelWidth"             'ラベル幅
    Public Const clmLabelHeight As String = "LabelHeight"           'ラベル高

    Sub New()
        ' テーブル作成
        Call CreateTable()

    End Sub

    ''' <summary>
    ''' Discards the current table and its rows and builds an empty one; references to the old table
    ''' held elsewhere still point at the disposed object.
    ''' </summary>
    Sub Initialize()
        If IsNothing(DT_KouteiLabels) = False Then
            DT_KouteiLabels.Dispose()
            DT_KouteiLabels = Nothing
        End If
        ' テーブル作成
        Call CreateTable()

    End Sub

    Sub CreateTable()
        'テーブル作成
        DT_KouteiLabels = New System.Data.DataTable(tblKouteiLabels)

        'カラム定義
        Call SetDC(DT_KouteiLabels)

    End Sub

    ''' <summary>
    ''' Adds nine columns with LabelID as the only primary key; a second call on the same table
    ''' throws because the names would repeat. No column has a default, so a row from NewRow stays
    ''' DBNull until each field is set.
    ''' </summary>
    Sub SetDC(ByRef DT As DataTable)

        Dim dc As System.Data.DataColumn
        Dim pk(0) As System.Data.DataColumn

        ' ラベルID
        dc = New DataColumn(clmLabelID, GetType(String))
        DT.Columns.Add(dc)
        pk(0) = dc
        DT.PrimaryKey = pk

        ' 工程項目定義ID
        dc = New DataColumn(clmDefineID, GetType(String))
        DT.Columns.Add(dc)

        ' 献立ID
        dc = New DataColumn(clmKondateID, GetType(String))
        DT.Columns.Add(dc)

        ' StaffIndex
        dc = New DataColumn(clmStaffSubIndex, GetType(Integer))
        DT.Columns.Add(dc)

        ' StaffRowIndex
        dc = New DataColumn(clmStaffRowIndex, GetType(Integer))
        DT.Columns.Add(dc)

        ' 座標_時刻
        dc = New DataColumn(clmCoordinatesTime, GetType(DateTime))
        DT.Columns.Add(dc)

        ' 座標_Y座標
        dc = New DataColumn(clmCoordinatesRateY, GetType(Single))
        DT.Columns.Add(dc)

        ' ラベル幅
        dc = New DataColumn(clmLabelWidth, GetType(Single))
        DT.Columns.Add(dc)

        ' ラベル高
        dc = New DataColumn(clmLabelHeight, GetType(Single))
        DT.Columns.Add(dc)

    End Sub

    ''' <summary>
    ''' Fills every column, appends the row and returns it so callers can keep editing it; a
    ''' duplicate ID from GetID makes Rows.Add throw.
    ''' </summary>
    Function AddDataRow(ByVal DefineID As String,
                        ByVal KondateID As String,
                        ByVal StarffSubIndex As Integer,
                        ByVal StarffRowIndex As Integer,
                        ByVal LocationTime As System.DateTime, ByVal LocationRateY As Single, ByVal LabelWidth As Single, ByVal LabelHeight As Single) As DataRow


        Dim DR As DataRow

        DR = DT_KouteiLabels.NewRow
        DR(clmLabelID) = "KLB_" & GetID()
        DR(clmDefineID) = DefineID
        DR(clmKondateID) = KondateID
        DR(clmStaffSubIndex) = StarffSubIndex
        DR(clmStaffRowIndex) = StarffRowIndex
        DR(clmCoordinatesTime) = LocationTime
        DR(clmCoordinatesRateY) = LocationRateY
        DR(clmLabelWidth) = LabelWidth
        DR(clmLabelHeight) = LabelHeight
        DT_KouteiLabels.Rows.Add(DR)

        Return DR

    End Function

    Sub RemoveDataRow(ByVal LabelID As String)

        Dim dr As DataRow

        ' Unknown IDs are ignored; a found row is detached rather than marked Deleted.
        dr = DT_KouteiLabels.Rows.Find(LabelID)
        If IsNothing(dr) = False Then
            DT_KouteiLabels.Rows.Remove(dr)
        End If

    End Sub

    ''' <summary>
    ''' Appends a copy of each source label whose KondateID equals targetKondateID, in the source
    ''' table's row order, with its CoordinatesTime moved onto the MealServiceDay of StartUp.MSP.
    ''' LabelIDs are copied unchanged, so a target that already holds one makes Rows.Add throw.
    ''' </summary>
    Sub CopyDataRows(ByVal souceMSP As MealServicePlanner, ByVal targetKondateID As String, htKondateStaffRowIndex As Hashtable)

        Dim DT_source As System.Data.DataTable = souceMSP.KTH.KouteihyouLabels.DT_KouteiLabels
        Dim DT_CopySourceStaffs As System.Data.DataTable = souceMSP.KTH.HinagataInfo.DT_KondateStaffs
        Dim DT_target As System.Data.DataTable = DT_KouteiLabels
        Dim dr_targetKuiki As DataRow

        ' データのコピー
        For Each dr As DataRow In DT_source.Rows
            If dr(clmKondateID).ToString = targetKondateID Then
                dr_targetKuiki = DT_target.NewRow
                dr_targetKuiki.ItemArray = dr.ItemArray

                ' 日付情報の補正
                Call UpdateDateTime(StartUp.MSP.KTH.HinagataInfo.MealServiceDay, dr_targetKuiki)

                ' テーブルに追加
                DT_target.Rows.Add(dr_targetKuiki)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Applies the single-row overload to every label row in place.
    ''' </summary>
    Sub SetStaffRowIndex(ByVal htKondateStaffRowIndex As Hashtable)

        Dim e As IEnumerator = DT_KouteiLabels.Rows().GetEnumerator

        While e.MoveNext
            Dim dr As DataRow = e.Current
            Call SetStaffRowIndex(dr, htKondateStaffRowIndex)
        End While

    End Sub

    ''' <summary>
    ''' Uses the same lookup as the item version: the exact KondateID and StaffSubIndex key first,
    ''' then lower StaffSubIndex values down to 0, with the first hit winning. If no key matches,
    ''' StaffRowIndex is left untouched.
    ''' </summary>
    Sub SetStaffRowIndex(ByRef DR_KouteiLabel As System.Data.DataRow, ByVal htKondateStaffRowIndex As Hashtable)

        Dim KondateID As String
        Dim StaffSubIndex As Integer
        Dim key As String

        KondateID = DR_KouteiLabel(clmKondateID).ToString
        StaffSubIndex = DR_KouteiLabel(clmStaffSubIndex)
        key = StartUp.MSP.KTH.HinagataInfo.GetKondateStaffKey(KondateID, StaffSubIndex)
        If htKondateStaffRowIndex.ContainsKey(key) = True Then
            DR_KouteiLabel(clmStaffRowIndex) = htKondateStaffRowIndex.Item(key)
        Else
            For x As Integer = StaffSubIndex - 1 To 0 Step -1
                key = StartUp.MSP.KTH.HinagataInfo.GetKondateStaffKey(KondateID, x)
                If htKondateStaffRowIndex.ContainsKey(key) = True Then
                    DR_KouteiLabel(clmStaffRowIndex) = htKondateStaffRowIndex.Item(key)
                    Exit For
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Replaces the date of CoordinatesTime with the date of MealServiceDay and keeps its time of
    ''' day, so a label at 14:00 stays at 14:00 on the new day.
    ''' </summary>
    Sub UpdateDateTime(ByVal MealServiceDay As System.DateTime, ByRef DR_KouteiItem As System.Data.DataRow)

        Dim currentDT As DateTime

        currentDT = DR_KouteiItem(clmCoordinatesTime)
        DR_KouteiItem(clmCoordinatesTime) = MealServiceDay.Date + currentDT.TimeOfDay

    End Sub

    Sub DeleteUnrelationalDatas(ByVal hsTargetID As HashSet(Of String))

        Dim DR As DataRow

        ' Iterates from the end so removals do not shift the indices still to be visited.
        For i As Integer = DT_KouteiLabels.Rows.Count - 1 To 0 Step -1

            DR = DT_KouteiLabels.Rows(i)
            If hsTargetID.Contains(DR(clmKondateID).ToString) = False Then
                ' 関連のない献立の場合削除
                DT_KouteiLabels.Rows.Remove(DR)
                DR.Delete()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing for a Nothing row. Otherwise it adds a clone with a fresh LabelID placed
    ''' offsetSize away from the original and returns it. DefineID, KondateID, width and height
    ''' carry over unchanged, while staff slot, row, time and vertical rate are recomputed from the
    ''' new location.
    ''' </summary>
    Function CopyLabel(ByVal DR_Label As System.Data.DataRow, ByVal offsetSize As System.Drawing.SizeF) As System.Data.DataRow

        Dim DR_copiedLabel As DataRow = Nothing

        If IsNothing(DR_Label) = False Then
            DR_copiedLabel = DT_KouteiLabels.NewRow
            ' At this point the clone still carries the original's placement, so
            ' GetKouteiLabelRect below measures the original label's rectangle.
            DR_copiedLabel.ItemArray = DR_Label.ItemArray
            DR_copiedLabel(MSP_KouteihyouLabels.clmLabelID) = "KLB_" & GetID()
            Dim displaySet As DisplaySet = StartUp.MSP.KTH.Layout.DisplaySet
            Dim currentClientRectF As System.Drawing.RectangleF = StartUp.MSP.KTH.KouteihyouArea.GetKouteiLabelRect(DR_copiedLabel, StartUp.MSP.KTH.HinagataInfo)
            ' Shifts the rectangle's top-left corner by offsetSize, not its center.
            Dim currentCaenterClientPointF As New System.Drawing.PointF(currentClientRectF.X + offsetSize.Width, currentClientRectF.Y + offsetSize.Height)
            ' The shifted point goes through GetRelationalLocation with the current DisplaySet
            ' Offset and Scale, and GetSelectionSet_fromLocation then maps it to a staff slot,
            ' row, time and vertical rate.
            Dim currentDisplayPointF As System.Drawing.PointF = displaySet.GetRelationalLocation(currentCaenterClientPointF, displaySet.Offset, displaySet.Scale)
            Dim SelectionSet As MSP_KouteihyouArea.SelectionSet = StartUp.MSP.KTH.KouteihyouArea.GetSelectionSet_fromLocation(currentDisplayPointF, StartUp.MSP.KTH.Layout.DisplaySet, StartUp.MSP.KTH.HinagataInfo)
            DR_copiedLabel(clmStaffSubIndex) = SelectionSet.StaffSubIndex
            DR_copiedLabel(clmStaffRowIndex) = SelectionSet.StaffRowIndex
            DR_copiedLabel(clmCoordinatesTime) = SelectionSet.mdCoordinatesTime
            DR_copiedLabel(clmCoordinatesRateY) = SelectionSet.mdCoordinatesRateY
            ' The row joins the table only after all placement fields are set.
            DT_KouteiLabels.Rows.Add(DR_copiedLabel)
        End If
        Return DR_copiedLabel
    End Function

End Class
