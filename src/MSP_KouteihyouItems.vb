''' <summary>
''' Holds the process items of a schedule in one in-memory DataTable keyed by a string ID. Each row
''' ties a caption and a start and end time to a KondateID, a staff slot and a row position, along
''' with display colors and a font size. The constructor and Initialize both build a fresh, empty
''' table through CreateTable and SetDC, so the columns exist only after one of them has run. Rows
''' enter through AddDataRow or CopyDataRows and leave through RemoveDataRow or
''' DeleteUnrelationalDatas. SetStaffRowIndex, UnmergeCells and UpdateDateTime rewrite fields of
''' rows already in the table, reading shared state on StartUp.MSP.KTH.HinagataInfo.
''' </summary>
Public Class MSP_KouteihyouItems
    '工程項目
    Public DT_KouteiItems As System.Data.DataTable                  '工程項目

    ' テーブル定義

    Public Const ExtKouteiItems As String = "kitm"
    Public Const tblKouteiItems As String = "KouteiItems"   '工程項目テーブル

    ''' <summary>
    ''' Primary key column; AddDataRow fills it with "KIT_" followed by GetID().
    ''' </summary>
    Public Const clmID As String = "ID"                   '工程項目ID
    Public Const clmKondateID As String = "KondateID"               '献立ID
    Public Const clmStaffSubIndex As String = "StaffSubIndex"       '従事者番号
    Public Const clmStaffRowIndex As String = "StaffRowIndex"       '行No
    ''' <summary>
    ''' UnmergeCells resets this to 1, while AddDataRow stores whatever count its caller passes.
    ''' </summary>
    Public Const clmConcatRowCount As String = "ConcatRowCount"     '結合行数
    Public Const clmCaption As String = "Caption"                   '表記
    Public Const clmStartTime As String = "StartTime"               '開始時刻
    Public Const clmEndTime As String = "EndTime"                   '終了終刻
    Public Const clmForeColor As String = "ForeColor"               '前景色
    Public Const clmBackColor As String = "BackColor"               '背景色
    Public Const clmArrowColor As String = "ArrowColor"             '矢印色
    Public Const clmFontSize As String = "FontSize"                 'フォントサイズ
    ''' <summary>
    ''' The constant is named KuikiID but the stored column name is "Kuiki", so callers must go
    ''' through the constant.
    ''' </summary>
    Public Const clmKuikiID As String = "Kuiki"                     '区域

    Sub New()
        ' テーブル作成
        Call CreateTable()

    End Sub

    ''' <summary>
    ''' Throws away the current table with all its rows and builds an empty one; any reference to
    ''' the old table held elsewhere still points at the disposed object.
    ''' </summary>
    Sub Initialize()
        If IsNothing(DT_KouteiItems) = False Then
            DT_KouteiItems.Dispose()
            DT_KouteiItems = Nothing
        End If
        ' テーブル作成
        Call CreateTable()
    End Sub

    Sub CreateTable()
        'テーブル作成
        DT_KouteiItems = New System.Data.DataTable(tblKouteiItems)

        'カラム定義
        Call SetDC(DT_KouteiItems)
    End Sub


    ''' <summary>
    ''' Adds thirteen columns with ID as the only primary key, so Rows.Add rejects a repeated ID and
    ''' Rows.Find looks rows up by ID alone. Calling it twice on the same table throws because the
    ''' column names would repeat.
    ''' </summary>
    Sub SetDC(ByRef DT As DataTable)

        Dim dc As System.Data.DataColumn
        Dim pk(0) As System.Data.DataColumn

        '==================================================================
        'カラム設定

        ' 工程項目ID
        dc = New DataColumn(clmID, GetType(String))
        DT.Columns.Add(dc)
        pk(0) = dc
        DT.PrimaryKey = pk

        ' 献立ID
        dc = New DataColumn(clmKondateID, GetType(String))
        DT.Columns.Add(dc)
        ' StaffIndex
        dc = New DataColumn(clmStaffSubIndex, GetType(Integer))
        DT.Columns.Add(dc)
        ' StaffRowIndex
        dc = New DataColumn(clmStaffRowIndex, GetType(Integer))
        DT.Columns.Add(dc)
        ' 結合行数
        dc = New DataColumn(clmConcatRowCount, GetType(Integer))
        DT.Columns.Add(dc)

        '表記
        dc = New DataColumn(clmCaption, GetType(String))
        ' Defaults apply only to NewRow rows whose fields are left unset; AddDataRow writes every
        ' column itself.
        dc.DefaultValue = "工程"
        DT.Columns.Add(dc)

        '開始時刻
        dc = New DataColumn(clmStartTime, GetType(DateTime))
        DT.Columns.Add(dc)

        '終了時刻
        dc = New DataColumn(clmEndTime, GetType(DateTime))
        DT.Columns.Add(dc)

        '前景色
        dc = New DataColumn(clmForeColor, GetType(String))
        ' Colors are kept as the string from General_Graphics.GetHexColor_fromColor, not as Color
        ' values.
        dc.DefaultValue = General_Graphics.GetHexColor_fromColor(System.Drawing.Color.Black)
        DT.Columns.Add(dc)

        '背景色
        dc = New DataColumn(clmBackColor, GetType(String))
        dc.DefaultValue = General_Graphics.GetHexColor_fromColor(System.Drawing.Color.White)
        DT.Columns.Add(dc)

        '矢印色
        dc = New DataColumn(clmArrowColor, GetType(String))
        dc.DefaultValue = General_Graphics.GetHexColor_fromColor(System.Drawing.Color.Black)
        DT.Columns.Add(dc)

        'フォントサイズ
        dc = New DataColumn(clmFontSize, GetType(Single))
        dc.DefaultValue = 9
        DT.Columns.Add(dc)

        '区域
        dc = New DataColumn(clmKuikiID, GetType(String))
        dc.DefaultValue = ""
        DT.Columns.Add(dc)

    End Sub

    ''' <summary>
    ''' Creates, fills and appends a row in one step and returns it so the caller can change it
    ''' further. Its colors, font size 9 and empty Kuiki match the column defaults. A repeated ID
    ''' from GetID would make Rows.Add throw through the primary key.
    ''' </summary>
    Function AddDataRow(ByVal KondateID As String,
                        ByVal StarffSubIndex As Integer,
                        ByVal StarffRowIndex As Integer,
                        ByVal ConcatRowCount As Integer,
                        ByVal Caption As String,
                        ByVal StartTime As System.DateTime, ByVal EndTime As System.DateTime) As DataRow

        Dim DR As DataRow

        DR = DT_KouteiItems.NewRow
        DR(clmID) = "KIT_" & GetID()
        DR(clmKondateID) = KondateID
        DR(clmStaffSubIndex) = StarffSubIndex
        DR(clmStaffRowIndex) = StarffRowIndex
        DR(clmConcatRowCount) = ConcatRowCount
        DR(clmCaption) = Caption
        DR(clmStartTime) = StartTime
        DR(clmEndTime) = EndTime
        DR(clmForeColor) = General_Graphics.GetHexColor_fromColor(System.Drawing.Color.Black)
        DR(clmBackColor) = General_Graphics.GetHexColor_fromColor(System.Drawing.Color.White)
        DR(clmArrowColor) = General_Graphics.GetHexColor_fromColor(System.Drawing.Color.Black)
        DR(clmFontSize) = 9
        DR(clmKuikiID) = ""
        DT_KouteiItems.Rows.Add(DR)

        Return DR

    End Function

    Sub RemoveDataRow(ByVal kouteiItemID As String)

        Dim dr As DataRow

        ' Find searches by the primary key; an unknown ID leaves the table as it is.
        dr = DT_KouteiItems.Rows.Find(kouteiItemID)
        If IsNothing(dr) = False Then
            ' Rows.Remove detaches the row outright instead of marking it Deleted, so it leaves no
            ' entry for GetChanges.
            DT_KouteiItems.Rows.Remove(dr)
        End If

    End Sub

    ''' <summary>
    ''' Appends copies of each row in the source planner's item table whose KondateID equals
    ''' targetKondateID, moving each copy onto the current planner's MealServiceDay. The whole
    ''' ItemArray is copied, ID included, so the target must not already hold those IDs or Rows.Add
    ''' throws.
    ''' </summary>
    Sub CopyDataRows(ByVal souceMSP As MealServicePlanner, ByVal targetKondateID As String, htKondateStaffRowIndex As Hashtable)

        Dim DT_source As System.Data.DataTable = souceMSP.KTH.KouteihyouItems.DT_KouteiItems
        Dim DT_CopySourceStaffs As System.Data.DataTable = souceMSP.KTH.HinagataInfo.DT_KondateStaffs
        Dim DT_target As System.Data.DataTable = DT_KouteiItems
        Dim drs_Kuiki As DataRow()
        Dim dr_targetKuiki As DataRow

        Dim dr As DataRow

        ' データのコピー
        drs_Kuiki = DT_source.Select("", "[KondateID] ASC,[StaffRowIndex] ASC, [StartTime]")
        For index As Integer = 0 To drs_Kuiki.Length - 1 Step 1
            dr = drs_Kuiki(index)
            If dr(clmKondateID).ToString = targetKondateID Then
                dr_targetKuiki = DT_target.NewRow
                dr_targetKuiki.ItemArray = dr.ItemArray

                If IsNothing(dr_targetKuiki) = False Then

                    ' 日付情報の補正
                    Call UpdateDateTime(StartUp.MSP.KTH.HinagataInfo.MealServiceDay, dr_targetKuiki)

                    ' テーブルに追加
                    DT_target.Rows.Add(dr_targetKuiki)
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Applies the single-row overload to every row of the table in place.
    ''' </summary>
    Sub SetStaffRowIndex(ByVal htKondateStaffRowIndex As Hashtable)

        Dim e As IEnumerator = DT_KouteiItems.Rows().GetEnumerator

        While e.MoveNext
            Dim dr As DataRow = e.Current
            Call SetStaffRowIndex(dr, htKondateStaffRowIndex)
        End While

    End Sub
    ''' <summary>
    ''' Builds the key for the row's KondateID and StaffSubIndex with GetKondateStaffKey and takes
    ''' the stored row number. If that exact key is missing, it walks down through lower
    ''' StaffSubIndex values and the first hit wins: with StaffSubIndex 3 and keys only for 0 and 1,
    ''' the row index of 1 is used. If nothing matches, including StaffSubIndex 0 with no entry,
    ''' StaffRowIndex keeps its old value.
    ''' </summary>
    Sub SetStaffRowIndex(ByRef DR_KouteiItem As System.Data.DataRow, ByVal htKondateStaffRowIndex As Hashtable)

        Dim KondateID As String
        Dim StaffSubIndex As Integer
        Dim key As String

        KondateID = DR_KouteiItem(clmKondateID).ToString
        StaffSubIndex = DR_KouteiItem(clmStaffSubIndex)
        key = StartUp.MSP.KTH.HinagataInfo.GetKondateStaffKey(KondateID, StaffSubIndex)
        If htKondateStaffRowIndex.ContainsKey(key) = True Then
            DR_KouteiItem(clmStaffRowIndex) = htKondateStaffRowIndex.Item(key)
        Else
            For x As Integer = StaffSubIndex - 1 To 0 Step -1
                key = StartUp.MSP.KTH.HinagataInfo.GetKondateStaffKey(KondateID, x)
                If htKondateStaffRowIndex.ContainsKey(key) = True Then
                    DR_KouteiItem(clmStaffRowIndex) = htKondateStaffRowIndex.Item(key)
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Only ConcatRowCount changes; every other field of the row stays as it was.
    ''' </summary>
    Sub UnmergeCells(ByRef DR_KouteiItem As System.Data.DataRow)

        DR_KouteiItem(clmConcatRowCount) = 1

    End Sub

    ''' <summary>
    ''' Keeps the time of day of StartTime and EndTime and replaces their date with the date of
    ''' MealServiceDay, so 10:30 stays 10:30 on the new day. An end time on the following day, say
    ''' 01:00 after a 23:00 start, lands on the same day and so comes before the start.
    ''' </summary>
    Sub UpdateDateTime(ByVal MealServiceDay As System.DateTime, ByRef DR_KouteiItem As System.Data.DataRow)

        Dim currentDT As DateTime

        currentDT = DR_KouteiItem(clmStartTime)
        DR_KouteiItem(clmStartTime) = MealServiceDay.Date + currentDT.TimeOfDay


        currentDT = DR_KouteiItem(clmEndTime)
        DR_KouteiItem(clmEndTime) = MealServiceDay.Date + currentDT.TimeOfDay

    End Sub


    ''' <summary>
    ''' Removes every row whose KondateID is not in hTargetID.
    ''' </summary>
    Sub DeleteUnrelationalDatas(ByVal hTargetID As HashSet(Of String))

        Dim DR As DataRow

        ' Walks backwards so that removing a row does not shift the indices of rows still to be
        ' checked; a forward loop would skip the row after each removal.
        For i As Integer = DT_KouteiItems.Rows.Count - 1 To 0 Step -1

            DR = DT_KouteiItems.Rows(i)
            If hTargetID.Contains(DR(clmKondateID).ToString) = False Then
                ' 関連のない献立の場合削除
                DT_KouteiItems.Rows.Remove(DR)
                DR.Delete()
            End If
        Next

    End Sub

End Class
