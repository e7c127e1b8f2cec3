''' <summary>
''' Holds the table of food-item line definitions for the flow diagram, one row per item keyed by an
''' ID column, with line color, width, style, visibility and the owning menu ID. The constructor and
''' Initialize build the table through CreateTable and SetDC_Shokuzai. Rows come in two ways: AddDR
''' picks a palette color from the current row count and a line style from the allergy flag, and
''' CopyDataRows clones all rows of one menu ID from another planner's table.
''' </summary>
Public Class MSP_DousenDefine_Shokuzai

    '---スキーマ-----------------------------------------------------------------------------------------------
    Public DT_DsnShokuzai As DataTable '動線定義.食材テーブル

    '設計上必要な定数定義
    Public Const ExtDsnShokuzai As String = "dsh"
    Public Const tblDsnShokuzai As String = "DousenShokuzai"

    'データタイプ定義
    Public Const clmShokuzai_ID As String = "Shokuzai_ID"
    Public Const clmShokuzai_Shokuzai As String = "Shokuzai"
    Public Const clmShokuzai_LineColor As String = "Shokuzai_LineColor"
    Public Const clmShokuzai_LineWidth As String = "Shokuzai_LineWidth"
    Public Const clmShokuzai_LineStyle As String = "Shokuzai_LineStyle"
    Public Const clmShokuzai_IsVisible As String = "Shokuzai_IsVisible"
    Public Const clmShokuzai_KondateID As String = "Shokuzai_KondateID"


    Public Sub New()
        Initialize()
    End Sub

    Public Sub Initialize()
        ' The previous table is disposed before a new one replaces it, so a reference to
        ' DT_DsnShokuzai taken before Initialize is left holding a disposed table; read the field
        ' again afterward.
        If Not IsNothing(Me.DT_DsnShokuzai) Then
            Me.DT_DsnShokuzai.Dispose()
            Me.DT_DsnShokuzai = Nothing
        End If

        CreateTable()
    End Sub

    Public Sub CreateTable()
        Me.DT_DsnShokuzai = New DataTable(tblDsnShokuzai)

        SetDC_Shokuzai(Me.DT_DsnShokuzai)
    End Sub

    Public Sub SetDC_Shokuzai(ByRef DT As DataTable)
        Dim clm As DataColumn
        Dim arrPC(0) As DataColumn

        clm = New DataColumn(clmShokuzai_ID, GetType(String))
        DT.Columns.Add(clm)
        arrPC(0) = clm

        ' The ID column is the primary key, so adding a row whose ID already exists throws a
        ' ConstraintException.
        DT.PrimaryKey = arrPC

        clm = New DataColumn(clmShokuzai_Shokuzai, GetType(String))
        DT.Columns.Add(clm)

        clm = New DataColumn(clmShokuzai_LineColor, GetType(String))
        ' These defaults apply when a row leaves the value unset: opaque black in #AARRGGBB form,
        ' width 2, solid line and visible. AddDR always sets color and style itself, so only width
        ' and visibility come from the defaults there.
        clm.DefaultValue = "#FF000000"
        DT.Columns.Add(clm)

        clm = New DataColumn(clmShokuzai_LineWidth, GetType(Single))
        clm.DefaultValue = 2
        DT.Columns.Add(clm)

        clm = New DataColumn(clmShokuzai_LineStyle, GetType(String))
        clm.DefaultValue = "実線"
        DT.Columns.Add(clm)

        clm = New DataColumn(clmShokuzai_IsVisible, GetType(Boolean))
        clm.DefaultValue = True
        DT.Columns.Add(clm)

        clm = New DataColumn(clmShokuzai_KondateID, GetType(String))
        DT.Columns.Add(clm)

    End Sub
    Public Function GetNewID() As String
        ' The ID is SHK_ followed by whatever GetID returns, so uniqueness rests on GetID.
        Return "SHK_" & GetID()
    End Function
    Public Sub AddDR(shokuzaiName As String,
                     kondateID As String,
                     IsAllergyFriendly As Boolean)
        Dim newID = GetNewID()

        AddDR(newID, shokuzaiName, kondateID, IsAllergyFriendly)
    End Sub
    Public Sub AddDR(shokuzaiID As String,
                     shokuzaiName As String,
                     kondateID As String,
                     IsAllergyFriendly As Boolean)

        Dim dr As DataRow = Me.DT_DsnShokuzai.NewRow
        dr(clmShokuzai_ID) = shokuzaiID
        dr(clmShokuzai_Shokuzai) = shokuzaiName
        ' The palette index is the row count before this row is added, so the first row gets index
        ' 0 and the second gets index 1; after rows are deleted, two rows can end up with the same
        ' index.
        dr(clmShokuzai_LineColor) = StartUp.MSP.DSZ.Layout.GetDefaultIndexHexColor(Me.DT_DsnShokuzai.Rows.Count)
        If IsAllergyFriendly Then
            dr(clmShokuzai_LineStyle) = "二点鎖線"
        Else
            dr(clmShokuzai_LineStyle) = "実線"
        End If

        dr(clmShokuzai_KondateID) = kondateID
        Me.DT_DsnShokuzai.Rows.Add(dr)
    End Sub


    Public Sub CopyDataRows(souceMSP As MealServicePlanner,
                            tgtKondateID As String)
        ' Single quotes are doubled for the Select filter, so a menu ID of A'1 becomes the literal
        ' 'A''1' and stays one value in the expression.
        Dim drsSorce = souceMSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Select("[Shokuzai_KondateID] = '" & Replace(tgtKondateID, "'", "''") & "'")
        Dim dtTgt As DataTable = Me.DT_DsnShokuzai
        Dim drTgt As DataRow

        For Each drSource In drsSorce
            drTgt = dtTgt.NewRow
            ' ItemArray carries every column, the ID included. If this table already holds one of
            ' those IDs, Rows.Add throws and the rows copied before it stay in place.
            drTgt.ItemArray = drSource.ItemArray
            dtTgt.Rows.Add(drTgt)
        Next
    End Sub

End Class
