''' <summary>
''' Defines a LayoutObject table keyed by a string ID, where each row holds a table name, four
''' Double bounds, a rotation angle and an integer z-order. Unlike the other table classes, the
''' constructor only creates the empty named table, so SetDC must be called once before rows are
''' added or looked up.
''' </summary>
Public Class MSP_LayoutObject
    Public DT As System.Data.DataTable

    ' テーブル定義
    Public Const TableName As String = "LayoutObject"
    Public Const Extension As String = ".xml"
    Public Const clmID As String = "ID"
    Public Const clmTableName As String = "TableName"
    Public Const clmMinX As String = "MinX"
    Public Const clmMinY As String = "MinY"
    Public Const clmMaxX As String = "MaxX"
    Public Const clmMaxY As String = "MaxY"
    Public Const clmRotationAngle As String = "RotationAngle"
    Public Const clmZOrder As String = "ZOrder"

    Sub New()
        DT = New DataTable(TableName)
    End Sub

    ''' <summary>
    ''' Adds eight columns and makes ID the only primary key; a second call throws because the
    ''' column names would repeat.
    ''' </summary>
    Sub SetDC()

        Dim DC As System.Data.DataColumn
        Dim pk(0) As System.Data.DataColumn


        ' ID
        DC = New DataColumn(clmID, GetType(String))
        DT.Columns.Add(DC)
        pk(0) = DC
        DT.PrimaryKey = pk

        ' テーブル名
        DC = New DataColumn(clmTableName, GetType(String))
        DT.Columns.Add(DC)

        ' MinX
        DC = New DataColumn(clmMinX, GetType(Double))
        DT.Columns.Add(DC)

        ' MinY
        DC = New DataColumn(clmMinY, GetType(Double))
        DT.Columns.Add(DC)

        ' MaxX
        DC = New DataColumn(clmMaxX, GetType(Double))
        DT.Columns.Add(DC)

        ' MaxY
        DC = New DataColumn(clmMaxY, GetType(Double))
        DT.Columns.Add(DC)

        ' RotationAngle
        DC = New DataColumn(clmRotationAngle, GetType(Double))
        DT.Columns.Add(DC)

        ' zOrder
        DC = New DataColumn(clmZOrder, GetType(Integer))
        DT.Columns.Add(DC)

    End Sub

End Class
