''' <summary>
''' Keeps one undo and redo list that serves both the DSZ and KTH modes. Each AddHistory appends a
''' row with an ID and a mode to DT_Histroy, and stores copies of that mode's working tables in
''' slHistroy under the same ID; CurrentID marks the row that matches the present state. UnDo and
''' ReDo move CurrentID along the rows and call LoadData, which clears the mode's working tables,
''' merges the stored copies into them and repaints. Adding after an undo first drops every row past
''' CurrentID. Once MaxHistoryCount snapshots are held, the first key in slHistroy is dropped
''' together with its row.
''' </summary>
Public Class MSP_History
    '===処理戻し機能について===
    '履歴の集約方法：ハッシュテーブル名（SystemModeで分岐するディクショナリ）
    'ハッシュテーブルの構成
    '---KEY----TABLE_NAME
    '---Value--DataTable （本データは現行作業用）
    'データの状態を履歴に登録するタイミング及び保持方法
    '　セーブ時にそのテーブルのコピーを保持しておく
    'データの復元
    '　hs（Hashtable）のDataRowを一旦全削除、復元データをコピーして注入（Add）
    'IDの採番　
    '　HSTを接頭語にGUIDをメソッドで作る。
    'HistoryTable.ID,HistoryTable.CallMode,HistoryTable.SystemModeをキーとして、
    ' それぞれに対応する行の「取込み」及び「吐き出し」を処理する
    '   1.アクティブなデータのインデックスを取得
    '   2.インデックスの増減によりデータの呼び出し
    '   3.該当データの情報を基に往時のデータを復旧（ディクショナリのデータを呼び出し、ハッシュテーブルにコピー）

    Public Const Prefix As String = "HST"
    Public Const tblHistory As String = "History"
    Public Const clmID As String = "ID"
    Public Const clmSystemMode As String = "SystemMode"
    ''' <summary>
    ''' Rows stay in the order they were added, and undo and redo step by row position, not by ID.
    ''' </summary>
    Public DT_Histroy As DataTable
    Public CurrentID As String
    ''' <summary>
    ''' Counts the snapshots in slHistroy. Once the count reaches this limit, SetMemoryHistory drops
    ''' one snapshot before it stores the next.
    ''' </summary>
    Public MaxHistoryCount As Integer = 20
    'データの退避用コレクション
    Public slHistroy As SortedList(Of String, DataTable())

    Public Sub New()
        Initialize()
    End Sub
    Public Sub Initialize()
        If Not IsNothing(Me.DT_Histroy) Then
            Me.DT_Histroy.Dispose()
            Me.DT_Histroy = Nothing
        End If
        Me.DT_Histroy = New DataTable

        SetDC_History(Me.DT_Histroy)
        ' An empty CurrentID matches no row, so IsEnableUndo and IsEnableRedo both return False
        ' until a history entry is added.
        CurrentID = ""
        slHistroy = New SortedList(Of String, DataTable())
    End Sub

    Public Sub SetDC_History(ByRef DT As DataTable)
        Dim clm As DataColumn
        Dim arrPC(0) As DataColumn

        'ID
        clm = New DataColumn(clmID, GetType(String))
        DT.Columns.Add(clm)
        arrPC(0) = clm

        DT.PrimaryKey = arrPC

        'システムモード
        clm = New DataColumn(clmSystemMode, GetType(String))
        DT.Columns.Add(clm)

    End Sub

    Public Sub AddHistory(SystemMode As MealServicePlanner.SystemMode)


        ' Dropping the rows after CurrentID means a new action after an undo discards whatever
        ' could have been redone. With an empty or unknown CurrentID, every row is dropped.
        RemoveHistory() '現在のIDより後のデータ削除


        Dim newHistoryID As String = "HST_" & GetID()

        Dim dr As DataRow = DT_Histroy.NewRow
        dr(clmID) = newHistoryID
        ' The mode is stored by its enum name so that LoadData can parse it back with
        ' Enum.TryParse.
        dr(clmSystemMode) = System.Enum.GetName(GetType(MealServicePlanner.SystemMode), SystemMode)
        Me.DT_Histroy.Rows.Add(dr)

        ' Only DSZ and KTH store snapshots. Any other mode adds a row with no stored tables, and
        ' restoring that ID later finds nothing to merge.
        Select Case SystemMode
            Case MealServicePlanner.SystemMode.DSZ
                SetMemoryHistory(newHistoryID, StartUp.MSP.DSZ.HT)
            Case MealServicePlanner.SystemMode.KTH
                SetMemoryHistory(newHistoryID, StartUp.MSP.KTH.HT)
        End Select
        Me.CurrentID = newHistoryID

    End Sub
    Public Sub RemoveHistory()
        Dim currentIndex As Integer = -1
        '現在のデータインデックスの取得
        Dim dr As DataRow = DT_Histroy.Rows.Find(Me.CurrentID)
        If Not IsNothing(dr) Then
            currentIndex = DT_Histroy.Rows.IndexOf(dr)
        End If

        '現在のインデックスより後の全データ行をコレクションから消去
        Dim tgtID As String
        ' Rows are walked from the end so the indexes stay valid while deleting. Delete takes a
        ' row in the Added state out of the collection at once instead of only marking it.
        For i As Integer = Me.DT_Histroy.Rows.Count - 1 To currentIndex + 1 Step -1
            dr = DT_Histroy.Rows(i)
            tgtID = dr(clmID).ToString
            dr.Delete()
            slHistroy.Remove(tgtID)

        Next


    End Sub
    Public Sub UnDo()
        Dim currentIndex As Integer = -1

        '現在のデータインデックスの取得
        Dim dr As DataRow = DT_Histroy.Rows.Find(Me.CurrentID)
        If Not IsNothing(dr) Then
            currentIndex = DT_Histroy.Rows.IndexOf(dr)
        End If

        ' Undo needs a row before the current one; at index 0, or when no row matches CurrentID,
        ' nothing changes.
        If currentIndex > 0 Then
            Dim tgtSystemMode As String = DT_Histroy.Rows(currentIndex)(clmSystemMode).ToString
            ' CurrentID steps back one row even when that row belongs to the other mode, but the
            ' snapshot restored is the nearest earlier one of the current row's mode. Example:
            ' with rows DSZ a, KTH b, DSZ c and c current, CurrentID becomes b and a is restored
            ' into the DSZ tables. If no earlier row matches, only CurrentID moves.
            Me.CurrentID = DT_Histroy.Rows(currentIndex - 1)(clmID).ToString
            '戻す操作と同じモードの直前の履歴を復旧（履歴は両画面で共通のため）
            For i As Integer = currentIndex - 1 To 0 Step -1
                dr = DT_Histroy.Rows(i)
                If dr(clmSystemMode).ToString = tgtSystemMode Then
                    LoadData(dr(clmID).ToString, tgtSystemMode)
                    Exit For
                End If
            Next
        Else
            '起動時画面

        End If

    End Sub
    Public Sub ReDo()
        Dim currentIndex As Integer = -1

        '現在のデータインデックスの取得
        Dim dr As DataRow = DT_Histroy.Rows.Find(Me.CurrentID)
        If Not IsNothing(dr) Then
            currentIndex = DT_Histroy.Rows.IndexOf(dr)
        End If

        ' When CurrentID matches no row, the index is -1, so redo restores the first row if there
        ' is one.
        If currentIndex < DT_Histroy.Rows.Count - 1 Then
            dr = DT_Histroy.Rows(currentIndex + 1)
            Dim tgtHistoryID As String = dr(clmID).ToString
            Dim tgtSystemMode As String = dr(clmSystemMode).ToString

            Me.CurrentID = tgtHistoryID
            LoadData(tgtHistoryID, tgtSystemMode)
        Else
            '最終状態　変化がない
        End If

    End Sub
    Public Sub LoadData(ID As String, SystemModeName As String)
        Dim SystemMode As MealServicePlanner.SystemMode
        If [Enum].TryParse(SystemModeName, SystemMode) Then

            Select Case SystemMode
                Case MealServicePlanner.SystemMode.DSZ
                    ' CancelAsync only asks the background painter to stop and does not wait for
                    ' it; the tables are refilled at once and then repainted.
                    StartUp.MSP.DSZ.Layout.bgwPaint.CancelAsync()
                    RestoreTables(StartUp.MSP.DSZ.HT, ID)
                    StartUp.MSP.DSZ.Layout.ArySelectionSet = {} '選択中の行は復元で差し替わる
                    StartUp.MSP.DSZ.Layout.RefreshDousenzu()
                Case MealServicePlanner.SystemMode.KTH
                    RestoreTables(StartUp.MSP.KTH.HT, ID)
                    StartUp.MSP.KTH.Layout.ArySelectionSet = {}
                    StartUp.MSP.KTH.Layout.RefreshKouteihyou()
            End Select
        End If
    End Sub

    Public Sub RestoreTables(HT As Hashtable, ID As String)
        '作業用テーブルのDataRowを一旦全削除し、復元データをコピーして注入
        For Each DT As DataTable In Me.GetMemoryHistory(ID).Values
            ' Each stored table is matched to the working table of the same name, so that name
            ' must be a key in HT. Otherwise the cast yields Nothing and Clear throws. Clear
            ' followed by Merge leaves the working table holding exactly the stored rows while
            ' keeping the same DataTable object that other code refers to.
            CType(HT(DT.TableName), DataTable).Clear()
            CType(HT(DT.TableName), DataTable).Merge(DT)
        Next
    End Sub

    Public Sub DisposeHashtables(ByRef HT As Hashtable)
        ' Disposing a table does not change HT's keys, so the loop can finish before Clear empties
        ' the hashtable.
        For Each key As String In HT.Keys
            CType(HT(key), DataTable).Dispose()
        Next
        HT.Clear()
    End Sub
    Public Function IsEnableUndo() As Boolean
        '現在のIDを含む行のインデックスを取得
        Dim result As Boolean = False
        Dim dr As DataRow = DT_Histroy.Rows.Find(Me.CurrentID)
        If Not IsNothing(dr) Then
            ' This is the same test UnDo uses: true only when the current row exists and is not
            ' the first.
            If DT_Histroy.Rows.IndexOf(dr) > 0 Then
                result = True
            End If
        Else
            result = False
        End If
        Return result
    End Function
    Public Function IsEnableRedo() As Boolean
        Dim result As Boolean = False

        '現在のIDを含む行のインデックスを取得
        Dim dr As DataRow = DT_Histroy.Rows.Find(Me.CurrentID)
        If Not IsNothing(dr) Then
            If DT_Histroy.Rows.IndexOf(dr) < DT_Histroy.Rows.Count - 1 Then
                result = True
            End If
        End If
        Return result
    End Function

    Public Sub SetMemoryHistory(newHistoryID As String, HT As Hashtable)
        Dim index As Integer

        '履歴限界値を超える場合
        If Me.slHistroy.Count >= Me.MaxHistoryCount Then
            '最古データの削除
            'ハッシュテーブルに関連付いたテーブルを破棄
            Dim oldestKey As String = Me.slHistroy.Keys(0)
            For Each DT As DataTable In Me.slHistroy(oldestKey)
                DT.Dispose()
            Next
            Me.slHistroy.Remove(oldestKey)

            '最古データが属する行を削除
            Me.DT_Histroy.Rows.Remove(Me.DT_Histroy.Rows.Find(oldestKey))
        End If

        '保存用データのコピー
        Dim cp(HT.Values.Count - 1) As DataTable
        For Each DT As DataTable In HT.Values
            cp(index) = DT.Copy
            index += 1
        Next
        Me.slHistroy.Add(newHistoryID, cp)

    End Sub
    ''' <summary>
    ''' An unknown ID yields an empty Hashtable, so RestoreTables then changes nothing.
    ''' </summary>
    Public Function GetMemoryHistory(HistoryID As String) As Hashtable
        Dim result As New Hashtable
        If Me.slHistroy.ContainsKey(HistoryID) Then
            Dim tgts() As DataTable = Me.slHistroy(HistoryID)
            For Each DT As DataTable In tgts
                result.Add(DT.TableName, DT)
            Next
        End If

        Return result

    End Function
End Class
