' Groups one planner's parts: HinagataInfo and its staff table, the area, items, labels, and label
' and Kuiki definitions, plus layout, controls and a context menu. Initialize resets every part
' and registers the item and label tables in HT by table name. SaveFiles and LoadFiles store and
' restore these as separate XML files in one folder, named after table or member names.
' HinagataInfo and the area are serialized as objects, and the tables are written as data.
Imports System.IO
Public Class MSP_Kouteihyou
    ''' <summary>
    ''' Filled only by Initialize, so it stays empty after construction until Initialize is called.
    ''' </summary>
    Public HT As New Hashtable
    Public HinagataInfo As MSP_HinagataInfo
    Public KouteihyouArea As MSP_KouteihyouArea
    Public KouteihyouItems As MSP_KouteihyouItems
    Public KouteihyouLabels As MSP_KouteihyouLabels
    Public LabelDefine As MSP_KouteiDefine_Label
    Public KuikiDefine As MSP_KouteiDefine_Kuiki

    Public Layout As KouteihyouLayout
    Public Controls As Kouteihyou_Controls
    Public ucContexetMenu As ucZumen_ContextMenu

    Public Sub New()
        ' HinagataInfo is created first because SetArea reads its staff table; Layout likewise
        ' precedes Controls, which receives it.
        HinagataInfo = New MSP_HinagataInfo
        KouteihyouArea = New MSP_KouteihyouArea
        KouteihyouArea.SetArea(HinagataInfo.DT_KondateStaffs)
        KouteihyouItems = New MSP_KouteihyouItems
        KouteihyouLabels = New MSP_KouteihyouLabels
        LabelDefine = New MSP_KouteiDefine_Label
        KuikiDefine = New MSP_KouteiDefine_Kuiki
        Layout = New KouteihyouLayout
        Controls = New Kouteihyou_Controls(Layout)
        ucContexetMenu = New ucZumen_ContextMenu
    End Sub
    Public Sub Initialize()
        ' Clearing first is required because Hashtable.Add throws on an existing key when
        ' Initialize runs again.
        HT.Clear()
        HinagataInfo.Initialize()
        KouteihyouArea.Initialize()
        KouteihyouArea.SetArea(HinagataInfo.DT_KondateStaffs)
        KouteihyouItems.Initialize()
        KouteihyouLabels.Initialize()
        LabelDefine.Initialize()
        KuikiDefine.Initialize()
        For Each DT As DataTable In {KouteihyouItems.DT_KouteiItems, KouteihyouLabels.DT_KouteiLabels}
            HT.Add(DT.TableName, DT)
        Next
    End Sub
    Public Sub SaveFiles(ByVal DirectoryPath As String)
        If Not Directory.Exists(DirectoryPath) Then Directory.CreateDirectory(DirectoryPath)
        ' The staff table gets its own file besides the serialized HinagataInfo object, and
        ' LoadFiles reads both back in the same pairing.
        Dim targetFilePath As String = Path.Combine(DirectoryPath, HinagataInfo.DT_KondateStaffs.TableName & ".xml")
        SaveTable_ToXML(HinagataInfo.DT_KondateStaffs, targetFilePath)

        targetFilePath = Path.Combine(DirectoryPath, NameOf(HinagataInfo) & ".xml")
        General_Object.SaveObject_ToXml(HinagataInfo, targetFilePath)

        targetFilePath = Path.Combine(DirectoryPath, NameOf(KouteihyouArea) & ".xml")
        General_Object.SaveObject_ToXml(KouteihyouArea, targetFilePath)

        targetFilePath = Path.Combine(DirectoryPath, KouteihyouItems.DT_KouteiItems.TableName & ".xml")
        SaveTable_ToXML(KouteihyouItems.DT_KouteiItems, targetFilePath)

        targetFilePath = Path.Combine(DirectoryPath, KouteihyouLabels.DT_KouteiLabels.TableName & ".xml")
        SaveTable_ToXML(KouteihyouLabels.DT_KouteiLabels, targetFilePath)

        targetFilePath = Path.Combine(DirectoryPath, LabelDefine.DT_LabelDefine.TableName & ".xml")
        SaveTable_ToXML(LabelDefine.DT_LabelDefine, targetFilePath)

        targetFilePath = Path.Combine(DirectoryPath, KuikiDefine.DT_KuikiDefine.TableName & ".xml")
        SaveTable_ToXML(KuikiDefine.DT_KuikiDefine, targetFilePath)
    End Sub
    Public Sub LoadFiles(ByVal DirectoryPath As String)
        If Directory.Exists(DirectoryPath) Then

            Dim targetFilePath As String = Path.Combine(DirectoryPath, NameOf(HinagataInfo) & ".xml")
            ' HinagataInfo is replaced first, since the staff table's file name and the table
            ' being filled both come from the new object.
            HinagataInfo = General_Object.LoadObject_FromXml(HinagataInfo.GetType, targetFilePath)

            targetFilePath = Path.Combine(DirectoryPath, HinagataInfo.DT_KondateStaffs.TableName & ".xml")
            LoadTable_FromXML(HinagataInfo.DT_KondateStaffs, targetFilePath)
            HinagataInfo.UpdateDatatable(HinagataInfo.DT_KondateStaffs)

            targetFilePath = Path.Combine(DirectoryPath, NameOf(KouteihyouArea) & ".xml")
            KouteihyouArea = General_Object.LoadObject_FromXml(KouteihyouArea.GetType, targetFilePath)

            targetFilePath = Path.Combine(DirectoryPath, KouteihyouItems.DT_KouteiItems.TableName & ".xml")
            ' The tables below are filled in place, so the item and label tables registered in HT
            ' remain the same objects.
            LoadTable_FromXML(KouteihyouItems.DT_KouteiItems, targetFilePath)

            targetFilePath = Path.Combine(DirectoryPath, KouteihyouLabels.DT_KouteiLabels.TableName & ".xml")
            LoadTable_FromXML(KouteihyouLabels.DT_KouteiLabels, targetFilePath)

            targetFilePath = Path.Combine(DirectoryPath, LabelDefine.DT_LabelDefine.TableName & ".xml")
            LoadTable_FromXML(LabelDefine.DT_LabelDefine, targetFilePath)

            targetFilePath = Path.Combine(DirectoryPath, KuikiDefine.DT_KuikiDefine.TableName & ".xml")
            LoadTable_FromXML(KuikiDefine.DT_KuikiDefine, targetFilePath)
            ' The area is set from the global StartUp.MSP planner's staff table, not necessarily
            ' this instance's, which differs when a separate planner loads a file.
            KouteihyouArea.SetArea(StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs)
        End If

    End Sub

    Public Sub SaveTable_ToXML(ByVal DT As DataTable, ByVal filePath As String)
        ' WriteXml with only a path writes the data without a schema, so reading it back relies on
        ' the receiving table already having its columns.
        DT.WriteXml(filePath)
    End Sub
    Public Sub LoadTable_FromXML(ByRef DT As DataTable, ByVal filePath As String)
        ' A missing file leaves the table's current rows. An existing one clears the table first
        ' so loaded rows do not pile onto old ones.
        If File.Exists(filePath) Then
            DT.Clear()
            DT.ReadXml(filePath)
        End If
    End Sub
End Class
