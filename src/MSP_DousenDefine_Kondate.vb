''' <summary>
''' Keeps one row of line styling per kondate in DT_DsnKondate, keyed by Kondate_ID, with name,
''' color, width, style and visibility. The constructor calls Initialize, which disposes any
''' previous table and builds a new one through CreateTable and SetDC_Kondate. AddDR adds a row with
''' a given or fresh "KDT_" ID, a color chosen by row count and a style set by the allergy flag.
''' CopyDataRows copies the matching row from another MealServicePlanner unchanged.
''' </summary>
Public Class MSP_DousenDefine_Kondate

    Public DT_DsnKondate As DataTable

    Public Const ExtDsnKondate As String = "dsk"

    Public Const tblDsnKondate As String = "DousenKondate"
    Public Const clmKondate_ID As String = "Kondate_ID"
    Public Const clmKondate_Kondate As String = "Kondate"
    Public Const clmKondate_LineColor As String = "Kondate_LineColor"
    Public Const clmKondate_LineWidth As String = "Kondate_LineWidth"
    Public Const clmKondate_LineStyle As String = "Kondate_LineStyle"
    Public Const clmKondate_IsVisible As String = "Kondate_IsVisible"

    Public Sub New()
        Initialize()
    End Sub

    Public Sub Initialize()

        If Not IsNothing(DT_DsnKondate) Then
            DT_DsnKondate.Dispose()
            DT_DsnKondate = Nothing
        End If

        CreateTable()

    End Sub

    Public Sub CreateTable()

        DT_DsnKondate = New DataTable(tblDsnKondate)

        SetDC_Kondate(DT_DsnKondate)

    End Sub

    Public Sub SetDC_Kondate(ByRef DT As DataTable)

        Dim DC As DataColumn
        Dim DCS(0) As DataColumn

        DC = New DataColumn(clmKondate_ID, GetType(String))
        DT.Columns.Add(DC)
        DCS(0) = DC
        ' Kondate_ID is the primary key, so adding a second row with the same ID throws.
        DT.PrimaryKey = DCS

        DC = New DataColumn(clmKondate_Kondate, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmKondate_LineColor, GetType(String))
        ' AddDR always overwrites color and style. Width 2 and visible True come from these
        ' defaults.
        DC.DefaultValue = "#FF000000"
        DT.Columns.Add(DC)

        DC = New DataColumn(clmKondate_LineWidth, GetType(Single))
        DC.DefaultValue = 2
        DT.Columns.Add(DC)

        DC = New DataColumn(clmKondate_LineStyle, GetType(String))
        DC.DefaultValue = "破線"
        DT.Columns.Add(DC)

        DC = New DataColumn(clmKondate_IsVisible, GetType(Boolean))
        DC.DefaultValue = True
        DT.Columns.Add(DC)

    End Sub

    Public Function GetNewID() As String

        Return "KDT_" & General.GetID()

    End Function

    Public Sub AddDR(ByVal KondateName As String, ByVal IsAllergyFriendly As Boolean)

        Dim newID As String = GetNewID()

        AddDR(newID, KondateName, IsAllergyFriendly)

    End Sub

    Public Sub AddDR(ByVal ID As String, ByVal KondateName As String, ByVal IsAllergyFriendly As Boolean)

        Dim DR As DataRow = DT_DsnKondate.NewRow

        DR.Item(clmKondate_ID) = ID
        DR.Item(clmKondate_Kondate) = KondateName

        ' The count is read before the new row is added, so the first row asks for color 0, the
        ' second for 1, and so on.
        DR.Item(clmKondate_LineColor) = StartUp.MSP.DSZ.Layout.GetDefaultIndexHexColor(DT_DsnKondate.Rows.Count)
        ' Allergy-friendly kondate get a line style different from the default one.
        If IsAllergyFriendly Then
            DR.Item(clmKondate_LineStyle) = "二点鎖線"
        Else
            DR.Item(clmKondate_LineStyle) = "破線"
        End If

        DT_DsnKondate.Rows.Add(DR)

    End Sub

    Public Sub CopyDataRows(ByVal souceMSP As MealServicePlanner _
                            , ByVal tgtKondateID As String)

        '依存関係の確認
        'クラス　　データ名
        'OKZ        Kondate.ID

        Dim DRs() As DataRow = souceMSP.DSZ.DousenDefine_Kondate.DT_DsnKondate.Select("[" & MSP_DousenDefine_Kondate.clmKondate_ID & "] = '" & tgtKondateID & "'")
        Dim tgtDT As DataTable = DT_DsnKondate
        Dim TgtDR As DataRow

        For Each sdr As DataRow In DRs
            TgtDR = tgtDT.NewRow

            '複製したDataRowを新しいDataTableのDataRowとしてコレクションへ追加する
            'AddNewObjToDocumentクラスにて、コピー・貼り付け時に使用。
            TgtDR.ItemArray = sdr.ItemArray

            ' The ID is kept, so it must not already exist here. If the source has no match,
            ' nothing is added.
            tgtDT.Rows.Add(TgtDR)
        Next
    End Sub

End Class
