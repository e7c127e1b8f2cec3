''' <summary>
''' Holds label definitions keyed by ID, each with a type, text, font size, fore and back colours,
''' line width and line colour. AddDataRow creates rows with new "LBD_" IDs. CopyDataRows imports
''' from another planner only the definitions that labels in the current planner reference through
''' DefineID, so it must run after those labels are merged.
''' </summary>
Public Class MSP_KouteiDefine_Label
    Public DT_LabelDefine As DataTable
    Public Const ExtLabelDefine As String = "lbd"
    Public Const tblLabel As String = "LabelDefine"
    Public Const clmID As String = "ID"
    Public Const clmLabelType As String = "LabelType"
    Public Const clmLabelText As String = "LabelText"
    Public Const clmFontSize As String = "FontSize"
    Public Const clmForeColor As String = "ForeColor"
    Public Const clmBackColor As String = "BackColor"
    Public Const clmLineWidth As String = "LineWidth"
    Public Const clmLineColor As String = "LineColor"
    Public Sub New()
        Initialize()
    End Sub
    Public Sub Initialize()
        If Not IsNothing(DT_LabelDefine) Then
            DT_LabelDefine.Dispose()
            DT_LabelDefine = Nothing
        End If
        CreateTable()

    End Sub
    Public Sub CreateTable()
        DT_LabelDefine = New DataTable(tblLabel)
        SetDC(DT_LabelDefine)
    End Sub
    Public Sub SetDC(ByRef DT As DataTable)
        Dim DC As DataColumn
        Dim pk(0) As DataColumn
        DC = New DataColumn(clmID, GetType(String))
        DT.Columns.Add(DC)
        pk(0) = DC
        ' The ID key lets CopyDataRows use Rows.Find; a duplicate ID makes Rows.Add throw.
        DT.PrimaryKey = pk

        DC = New DataColumn(clmLabelType, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmLabelText, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmFontSize, GetType(Single))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmForeColor, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmBackColor, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmLineWidth, GetType(Single))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmLineColor, GetType(String))
        DT.Columns.Add(DC)
    End Sub
    Public Function GetNewID() As String
        Return "LBD_" & General.GetID()
    End Function
    ''' <summary>
    ''' Values are stored as given and the ID is generated here, so callers identify the new
    ''' definition through the returned row.
    ''' </summary>
    Public Function AddDataRow(ByVal LabelType As String,
                               ByVal LabelText As String,
                               ByVal FontSize As Single,
                               ByVal ForeFolor As String,
                               ByVal BackColor As String,
                               ByVal LineWidth As Single,
                               ByVal LineColor As String) As DataRow

        Dim DR As DataRow = DT_LabelDefine.NewRow
        DR.Item(clmID) = GetNewID()
        DR.Item(clmLabelType) = LabelType
        DR.Item(clmLabelText) = LabelText
        DR.Item(clmFontSize) = FontSize
        DR.Item(clmForeColor) = ForeFolor
        DR.Item(clmBackColor) = BackColor
        DR.Item(clmLineWidth) = LineWidth
        DR.Item(clmLineColor) = LineColor
        DT_LabelDefine.Rows.Add(DR)
        Return DR
    End Function

    ''' <summary>
    ''' Walks the current planner's label table. For each DefineID that the source has and this
    ''' table lacks, the source row is copied whole with the same ID, so merged labels resolve their
    ''' DefineID here. References already present, or missing from the source, are skipped, and a
    ''' DefineID used by several labels is copied once.
    ''' </summary>
    Public Sub CopyDataRows(ByVal souceMSP As MealServicePlanner)
        Dim souceDT As DataTable = souceMSP.KTH.LabelDefine.DT_LabelDefine
        Dim souceDR As DataRow
        Dim TargetDT As DataTable = DT_LabelDefine
        Dim tblLabel As DataTable = StartUp.MSP.KTH.KouteihyouLabels.DT_KouteiLabels
        For Each DR As DataRow In tblLabel.Rows
            Dim DefineID As String = DR.Item("DefineID").ToString
            If Not IsNothing(souceDT.Rows.Find(DefineID)) Then
                If IsNothing(TargetDT.Rows.Find(DefineID)) Then
                    souceDR = souceDT.Rows.Find(DefineID)
                    Dim DR_TGT As DataRow = TargetDT.NewRow
                    ' The ItemArray copy assumes both tables share the SetDC column order; a
                    ' source row with more values than this table has columns makes the assignment
                    ' throw.
                    DR_TGT.ItemArray = souceDR.ItemArray
                    TargetDT.Rows.Add(DR_TGT)
                End If
            End If
        Next
    End Sub
End Class
