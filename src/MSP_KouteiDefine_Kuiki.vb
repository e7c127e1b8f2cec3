''' <summary>
''' Holds the Kuiki definitions, a table keyed by ID with a caption, background colour string and
''' legend flag. AddDataRow creates rows with fresh "KUI_" IDs, and GetBackColor looks up a colour
''' by ID with a fallback. CopyDataRows imports from another planner just the definitions that the
''' current planner's items refer to.
''' </summary>
Public Class MSP_KouteiDefine_Kuiki
    Public DT_KuikiDefine As DataTable
    Public Const ExtKuikiDefine As String = "kid"
    Public Const tblKuiki As String = "KuikiDefine"
    Public Const clmKuikiID As String = "ID"
    Public Const clmCaption As String = "Caption"
    Public Const clmBackColor As String = "BackColor"
    Public Const clmIsLegendItem As String = "IsLegendItem"
    Public Sub New()
        Initialize()
    End Sub
    Public Sub Initialize()
        If Not IsNothing(DT_KuikiDefine) Then
            DT_KuikiDefine.Dispose()
            DT_KuikiDefine = Nothing
        End If
        CreateTable()

    End Sub
    Public Sub CreateTable()
        DT_KuikiDefine = New DataTable(tblKuiki)
        SetDC(DT_KuikiDefine)
    End Sub
    Public Sub SetDC(ByRef DT As DataTable)
        Dim DC As DataColumn
        Dim pk(0) As DataColumn
        DC = New DataColumn(clmKuikiID, GetType(String))
        DT.Columns.Add(DC)
        pk(0) = DC
        ' The ID key is what Rows.Find in CopyDataRows and GetBackColor searches on.
        DT.PrimaryKey = pk

        DC = New DataColumn(clmCaption, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmBackColor, GetType(String))
        DC.DefaultValue = "#FFFFFFFF"
        DT.Columns.Add(DC)

        DC = New DataColumn(clmIsLegendItem, GetType(Boolean))
        DC.DefaultValue = True
        DT.Columns.Add(DC)
    End Sub
    Public Function GetNewID() As String
        ' Uniqueness rests on General.GetID; a repeated ID would make Rows.Add throw on the
        ' primary key.
        Return "KUI_" & General.GetID()
    End Function
    Public Function AddDataRow(ByVal Caption As String, ByVal BackColor As String, ByVal IsLegendItem As Boolean) As DataRow
        Dim DR As DataRow = DT_KuikiDefine.NewRow
        DR.Item(clmKuikiID) = GetNewID()
        DR.Item(clmCaption) = Caption
        DR.Item(clmBackColor) = BackColor
        DR.Item(clmIsLegendItem) = IsLegendItem
        DT_KuikiDefine.Rows.Add(DR)
        Return DR
    End Function
    ''' <summary>
    ''' Scans the current planner's item table, not the source's, so it must run after items have
    ''' been merged. Each Kuiki ID that the source defines and this table lacks is copied with its
    ''' ID unchanged. IDs already present or unknown to the source are skipped, so an ID shared by
    ''' many items is copied once.
    ''' </summary>
    Public Sub CopyDataRows(ByVal souceMSP As MealServicePlanner)
        Dim souceDT As DataTable = souceMSP.KTH.KuikiDefine.DT_KuikiDefine
        Dim souceDR As DataRow
        Dim TargetDT As DataTable = DT_KuikiDefine
        Dim tblItem As DataTable = StartUp.MSP.KTH.KouteihyouItems.DT_KouteiItems
        For Each DR As DataRow In tblItem.Rows
            Dim DefineID As String = DR.Item("Kuiki").ToString
            If Not IsNothing(souceDT.Rows.Find(DefineID)) Then
                If IsNothing(TargetDT.Rows.Find(DefineID)) Then
                    souceDR = souceDT.Rows.Find(DefineID)
                    Dim DR_TGT As DataRow = TargetDT.NewRow
                    ' Copying by ItemArray relies on both tables having the column order that
                    ' SetDC creates.
                    DR_TGT.ItemArray = souceDR.ItemArray
                    TargetDT.Rows.Add(DR_TGT)
                End If
            End If
        Next
    End Sub
    Public Function GetBackColor(ByVal KuikiID As String) As String
        Dim DR As DataRow = DT_KuikiDefine.Rows.Find(KuikiID)
        If Not IsNothing(DR) Then
            GetBackColor = DR.Item(clmBackColor).ToString
        Else
            GetBackColor = "#FFFFFFFF"
        End If
    End Function
End Class
