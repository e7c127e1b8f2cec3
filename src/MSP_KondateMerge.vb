' Merges data from another saved planner file into the current planner held in StartUp.MSP.
' OpenReferenceFile extracts the file as an archive into a temporary folder and loads it into a
' separate MealServicePlanner. It splits that planner's multi-row items into one item per staff
' row. It then copies items, labels, label and Kuiki definitions and the Dousen tables into the
' current planner under the given KondateID. DeleteUnrelationalDatas and UpdateWorkTime work only
' on the current planner, the latter stretching its work window to fit every item.
Imports System.IO
Public Class MSP_KondateMerge
    Public Sub New()
    End Sub
    Public Function OpenReferenceFile(ByVal FilePath As String, ByVal KonodateID As String, ByVal htKondateStaffIndex As Hashtable) As Boolean
        OpenReferenceFile = False
        Dim fileName As String = Path.GetFileNameWithoutExtension(FilePath)
        Dim ext As String = Path.GetExtension(FilePath)
        ext = ext.ToUpper
        ' A separate planner receives the loaded file, so the current StartUp.MSP data changes
        ' only through the CopyDataRows calls below.
        Dim MSP_SUB As New MealServicePlanner(True)
        MSP_SUB.Initialize()
        MSP_SUB.CreateWorkDirectory()

        ' Any folder left from an earlier open of a file with the same base name is removed, so
        ' the chosen file is always extracted afresh.
        Dim dirTMPF As String = Path.Combine(StartUp.MSP.AppTempDirectory, "TMPF\" & fileName)
        If Directory.Exists(dirTMPF) Then
            Directory.Delete(dirTMPF, True)
        End If
        ' The XML in the extracted DOC subfolder supplies the version that decides whether
        ' anything is merged.
        Call General_ZipArchive.Zip_ExtractToDirectoryByContents(FilePath, dirTMPF)
        Dim targetDirPath As String = Path.Combine(dirTMPF, MSP_SUB.SubDir_DOC)
        Dim targetFilePath As String = Path.Combine(targetDirPath, MSP_SUB.SubDir_DOC & ".xml")
        If File.Exists(targetFilePath) Then
            MSP_SUB.DeserializeXml(targetFilePath, MSP_SUB.DOC, MSP_SUB.DOC.GetType)
        End If
        ' An empty version stops the merge: nothing is copied, an information message is shown and
        ' the function returns False.
        If MSP_SUB.DOC.Version <> "" Then
            targetDirPath = Path.Combine(dirTMPF, MSP_SUB.SubDir_KTH)
            MSP_SUB.KTH.LoadFiles(targetDirPath)

            targetDirPath = Path.Combine(dirTMPF, MSP_SUB.SubDir_DSZ)
            MSP_SUB.DSZ.LoadFiles(targetDirPath)

            MSP_SUB.FilePath_MSPF = FilePath

            ' Splitting runs before any copy, so every item that reaches the current planner
            ' covers a single staff row.
            Call SplitKouteiItems(MSP_SUB)

            ' Items and labels are copied before the definitions because LabelDefine and
            ' KuikiDefine scan the current planner's label and item tables to choose what to
            ' import. Reversing the order would leave newly merged references without their
            ' definitions.
            StartUp.MSP.KTH.KouteihyouItems.CopyDataRows(MSP_SUB, KonodateID, htKondateStaffIndex)
            StartUp.MSP.KTH.KouteihyouLabels.CopyDataRows(MSP_SUB, KonodateID, htKondateStaffIndex)
            StartUp.MSP.KTH.LabelDefine.CopyDataRows(MSP_SUB)
            StartUp.MSP.KTH.KuikiDefine.CopyDataRows(MSP_SUB)

            StartUp.MSP.DSZ.Dousen.CopyDataRows(MSP_SUB, KonodateID)
            StartUp.MSP.DSZ.DousenDefine_Kondate.CopyDataRows(MSP_SUB, KonodateID)
            StartUp.MSP.DSZ.DousenDefine_Shokuzai.CopyDataRows(MSP_SUB, KonodateID)

            OpenReferenceFile = True
        Else
            Dim msg As String = "互換性のない不明なバージョンのファイルであるため読み込めませんでした。"
            MessageBox.Show(FrmMain, msg, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Function
    ''' <summary>
    ''' The same ID set goes to the item, label and Dousen tables, each doing its own removal; the
    ''' label and Kuiki definition tables are not touched here.
    ''' </summary>
    Public Sub DeleteUnrelationalDatas(ByVal hsTargetID As HashSet(Of String))
        StartUp.MSP.KTH.KouteihyouItems.DeleteUnrelationalDatas(hsTargetID)
        StartUp.MSP.KTH.KouteihyouLabels.DeleteUnrelationalDatas(hsTargetID)
        StartUp.MSP.DSZ.Dousen.DeleteUnrelationalDatas(hsTargetID)
    End Sub
    ''' <summary>
    ''' Only widens the window. Start becomes the earliest of the current start and every item's
    ''' StartTime, and end becomes the latest of the current end and every EndTime. Example: a
    ''' window of 9:00–15:00 with items 8:30–10:00 and 13:00–16:00 becomes 8:30–16:00.
    ''' </summary>
    Public Sub UpdateWorkTime()
        Dim MealServiceDay As Date = StartUp.MSP.KTH.HinagataInfo.MealServiceDay
        Dim minST As Date = StartUp.MSP.KTH.HinagataInfo.WorkTime_Start
        Dim maxDT As Date = StartUp.MSP.KTH.HinagataInfo.WorkTime_End
        Dim ST, DT As Date
        For Each DR As DataRow In StartUp.MSP.KTH.KouteihyouItems.DT_KouteiItems.Rows
            ST = DR.Item("StartTime")
            DT = DR.Item("EndTime")
            If minST > ST Then minST = ST
            If maxDT < DT Then maxDT = DT
        Next
        StartUp.MSP.KTH.HinagataInfo.WorkTime_Start = minST
        StartUp.MSP.KTH.HinagataInfo.WorkTime_End = maxDT
    End Sub
    ''' <summary>
    ''' Each item spanning more than one staff row gets one copy per following row it covers. Every
    ''' copy is assigned that row's KondateID and sub index and carries the caption, times, colours,
    ''' font size and Kuiki. The original is then reset to span one row.
    ''' </summary>
    Public Sub SplitKouteiItems(ByVal targetMSP As MealServicePlanner)
        Dim KondateID As String
        Dim KondateStaffSubIndex As Integer
        Dim RowIndex As Integer
        Dim ConcatColumnCount As Integer

        Dim Caption As String
        Dim StartTime As Date
        Dim EndTime As Date

        Dim DR As DataRow
        Dim tgtSTRowIndex As Integer
        Dim ConcatRowCount As Integer
        Dim TMPA() As Object
        ' The upper bound is fixed when the loop starts, so any rows appended during the loop are
        ' not visited.
        For ItemIndex As Integer = 0 To targetMSP.KTH.KouteihyouItems.DT_KouteiItems.Rows.Count - 1
            DR = targetMSP.KTH.KouteihyouItems.DT_KouteiItems.Rows(ItemIndex)
            ' This holds the number of extra rows. Example: an item at StaffRowIndex 4 spanning 3
            ' rows gives 2, so staff rows 5 and 6 are looked up.
            ConcatRowCount = DR.Item("ConcatRowCount") - 1
            If ConcatRowCount > 0 Then
                KondateID = DR.Item("KondateID").ToString()
                RowIndex = DR.Item("StaffRowIndex")
                ConcatColumnCount = 1
                Caption = DR.Item("Caption").ToString
                StartTime = DR.Item("StartTime")
                EndTime = DR.Item("EndTime")
                For i As Integer = 0 To ConcatRowCount - 1
                    tgtSTRowIndex = RowIndex + (i + 1)
                    TMPA = targetMSP.KTH.HinagataInfo.GetKondateStaffSubIndex_fromStaffRowIndex(tgtSTRowIndex)
                    ' A staff row with no mapping, or a result not holding exactly two values,
                    ' gets no copy, yet the original is still cut to one row afterwards.
                    If IsNothing(TMPA) Then
                        Continue For
                    End If
                    If Not IsNothing(TMPA) Then
                        If TMPA.Length = 2 Then
                            KondateID = TMPA(0)
                            KondateStaffSubIndex = TMPA(1)
                            Dim DR_NEW As DataRow
                            DR_NEW = targetMSP.KTH.KouteihyouItems.AddDataRow(KondateID, KondateStaffSubIndex, RowIndex, ConcatColumnCount, Caption, StartTime, EndTime)
                            DR_NEW.Item("ForeColor") = DR.Item("ForeColor")
                            DR_NEW.Item("BackColor") = DR.Item("BackColor")
                            DR_NEW.Item("ArrowColor") = DR.Item("ArrowColor")
                            DR_NEW.Item("FontSize") = DR.Item("FontSize")
                            DR_NEW.Item("Kuiki") = DR.Item("Kuiki")
                        End If
                    End If
                Next
                DR.Item("ConcatRowCount") = 1
            End If
        Next
    End Sub
End Class
