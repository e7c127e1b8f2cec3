' Keeps a master table of code, name and address rows keyed on the code, loaded from a fixed file
' under the application's startup folder. The constructor fixes the folder and file paths and
' creates the folder if it is missing. It then builds the empty table through CreateTable and
' SetDC, and only when asked passes the file path and table to the inherited LoadTable. AddDR and
' RemoveDR work on whatever table they are given, so that table needs the schema from SetDC for
' their Rows.Find lookups by code.
Imports System.IO

''' <summary>
''' 施設マスタのクラス
''' </summary>
Public Class MSP_Shisetsu
    Inherits MSP_Base

#Region "定数"
    ''' <summary>
    ''' データファイルの拡張子
    ''' </summary>
    Public Const ExtShisetsu As String = "sst"
#End Region

#Region "データテーブルで使用する定数"
    ''' <summary>
    ''' データテーブルのテーブル名
    ''' </summary>
    Public Const tblShisetsu As String = "Shisetsu"

    ''' <summary>
    ''' データテーブルの列名
    ''' </summary>
    Public Const clmShisetsu_Code As String = "施設コード"
    Public Const clmShisetsu_Name As String = "施設名"
    Public Const clmShisetsu_Address As String = "住所"

#End Region

    Public DT_Shisetsu As DataTable

    '施設マスタ関連のパス
    Public DirPath_Master As String
    Public FilePath_Master As String


    Public Sub New(IsLoadTables As Boolean)
        'マスタファイルのロード
        DirPath_Master = System.IO.Path.Combine(Application.StartupPath, "SET\SST")
        ' Both paths are built from Application.StartupPath, so the file location follows the
        ' folder the program runs from.
        FilePath_Master = System.IO.Path.Combine(DirPath_Master, "Shisetsu.sst")

        If Directory.Exists(DirPath_Master) = False Then
            Directory.CreateDirectory(DirPath_Master)
        End If

        ' The table is created even when loading is skipped, so DT_Shisetsu is set after
        ' construction either way.
        Call CreateTable()

        If IsLoadTables = True Then
            LoadTable(FilePath_Master, DT_Shisetsu)
        End If
    End Sub

    ''' <summary>
    ''' データテーブルを初期化する
    ''' </summary>
    Public Sub Initialize()
        ' Gives an empty table with the same schema; the master file is not read again.
        DT_Shisetsu.Dispose()
        DT_Shisetsu = Nothing
        CreateTable()
    End Sub

    ''' <summary>
    ''' データテーブルを作成する
    ''' </summary>
    Public Sub CreateTable()
        DT_Shisetsu = New DataTable(tblShisetsu)
        Call SetDC(DT_Shisetsu)
    End Sub

    ''' <summary>
    ''' データテーブルに列を定義する
    ''' </summary>
    ''' <param name="DT">列の定義を行うデータテーブル</param>
    Public Sub SetDC(ByRef DT As DataTable)
        Dim dc As DataColumn
        Dim PK(0) As DataColumn

        '施設コード
        dc = New DataColumn(clmShisetsu_Code, GetType(String))
        DT.Columns.Add(dc)

        ' The code is the primary key, so Rows.Find in AddDR and RemoveDR searches by it and
        ' Rows.Add rejects a second row with the same code.
        PK(0) = dc
        DT.PrimaryKey = PK

        '施設名
        dc = New DataColumn(clmShisetsu_Name, GetType(String))
        DT.Columns.Add(dc)

        '住所
        dc = New DataColumn(clmShisetsu_Address, GetType(String))
        DT.Columns.Add(dc)
    End Sub

    ''' <summary>
    ''' データ行を追加する
    ''' </summary>
    ''' <param name="DT">データ行を追加するデータテーブル</param>
    ''' <param name="ShisetsuCode">施設コード</param>
    ''' <param name="ShisetsuName">施設名</param>
    ''' <param name="ShisetsuAddress">施設住所</param>
    Public Sub AddDR(ByRef DT As DataTable, ByVal ShisetsuCode As String, ByVal ShisetsuName As String, ByVal ShisetsuAddress As String)
        ' Looking up by code first means an existing code never produces a second row.
        Dim DR As DataRow = DT.Rows.Find(ShisetsuCode)

        If IsNothing(DR) = False Then
            ' An identical name and address leave the row untouched without asking. A difference
            ' asks the user, and only Yes overwrites name and address. In every case the method
            ' returns without adding a row.
            If DR(clmShisetsu_Name).ToString = ShisetsuName AndAlso
                DR(clmShisetsu_Address).ToString = ShisetsuAddress Then
            ElseIf MessageBox.Show(StartUp.FrmMain, "既に同じ施設コードが存在します。施設名と住所を更新しますか？", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                DR(clmShisetsu_Name) = ShisetsuName
                DR(clmShisetsu_Address) = ShisetsuAddress
            End If

            Exit Sub
        End If

        DR = DT.NewRow

        DR(clmShisetsu_Code) = ShisetsuCode
        DR(clmShisetsu_Name) = ShisetsuName
        DR(clmShisetsu_Address) = ShisetsuAddress

        DT.Rows.Add(DR)
    End Sub

    Public Sub RemoveDR(ByRef DT As DataTable, ByVal ShisetsuCode As String)
        Dim DR As DataRow = DT.Rows.Find(ShisetsuCode)

        ' An unknown code is ignored.
        If IsNothing(DR) = True Then
            Exit Sub
        End If

        DT.Rows.Remove(DR)
    End Sub
End Class
