' Keeps a history table with one row per KondateID, holding the Kondate, Shokuzai, staff text,
' allergy flag, meal service day and the path of the file it was saved in. The data is kept as XML
' in the SET\KHS folder under the application's startup folder. UpdateKondateHistory reads the
' current planner's staff table and upserts each row through SetDataRow, keyed on the primary key.
' LoadFile swaps in a deserialized table and adds the allergy column when a file lacks it, and
' SaveFile writes the table back. CheckExistsFile blanks recorded paths whose files have gone.
Imports System.IO
Imports System.Xml.Serialization
Public Class MSP_KondateHistory
    Public DT_KondateHistory As DataTable
    Public Const ExtKondateHistoryDefine As String = "KHS"
    Public Const tblKondateHistory As String = "KondateHistory"
    Public Const clmKondateID As String = "KondateID"
    Public Const clmKondate As String = "Kondate"
    Public Const clmShokuzai As String = "Shokuzai"
    Public Const clmStaffs As String = "Stuffs"
    Public Const clmIsAllergyFriendly As String = "IsAllergyFriendly"
    Public Const clmMealServiceDay As String = "MealServiceDay"
    Public Const clmFilePath As String = "FilePath"

    Public DirPath_Master As String = Path.Combine(Application.StartupPath, "SET\" & ExtKondateHistoryDefine)
    Public FilePath_Master As String = Path.Combine(DirPath_Master, tblKondateHistory & ".xml")
    Public Sub New()
        ' The folder is created before the table is built, so it exists even if nothing is ever
        ' saved.
        If Not Directory.Exists(DirPath_Master) Then Directory.CreateDirectory(DirPath_Master)
        Initialize()
    End Sub

    Public Sub Initialize()
        ' Disposing the old table first lets Initialize run repeatedly; each call leaves a fresh,
        ' empty table with the SetDC schema.
        If Not IsNothing(DT_KondateHistory) Then
            DT_KondateHistory.Dispose()
            DT_KondateHistory = Nothing
        End If
        CreateTable()
    End Sub
    Public Sub CreateTable()
        DT_KondateHistory = New DataTable(tblKondateHistory)
        SetDC(DT_KondateHistory)
    End Sub
    Public Sub SetDC(ByRef DT As DataTable)
        Dim DC As DataColumn
        Dim pk(0) As DataColumn
        DC = New DataColumn(clmKondateID, GetType(String))
        DT.Columns.Add(DC)
        pk(0) = DC
        ' KondateID is the only key column, which Rows.Find in SetDataRow depends on; adding a
        ' second row with an existing ID throws a ConstraintException.
        DT.PrimaryKey = pk

        DC = New DataColumn(clmKondate, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmShokuzai, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmStaffs, GetType(String))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmIsAllergyFriendly, GetType(String))
        DC.DefaultValue = False
        DT.Columns.Add(DC)

        'MealServiceDay
        DC = New DataColumn(clmMealServiceDay, GetType(Date))
        DT.Columns.Add(DC)

        DC = New DataColumn(clmFilePath, GetType(String))
        DT.Columns.Add(DC)
    End Sub
    ''' <summary>
    ''' Every staff row is stamped with the plan's single MealServiceDay and the given save path.
    ''' History rows for KondateIDs not in the current staff table are left as they were.
    ''' </summary>
    Public Sub UpdateKondateHistory(ByVal SaveFilePath As String)
        Dim MealServiceDay As Date = StartUp.MSP.KTH.HinagataInfo.MealServiceDay
        For Each DR As DataRow In StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs.Rows
            SetDataRow(DR, MealServiceDay, SaveFilePath)
        Next
    End Sub
    Public Sub SetDataRow(ByVal DR_KondateStuffs As DataRow, ByVal MealServiceDay As Date, ByVal FilePath As String)
        Dim DR As DataRow = DT_KondateHistory.NewRow
        Dim fields() As String = {DR_KondateStuffs.Item(clmKondateID)}
        ' Upsert: an unknown KondateID gets a new row keyed by its string form, while a known one
        ' reuses its row. If the staff table lists one ID twice, the later row's values win.
        If IsNothing(DT_KondateHistory.Rows.Find(fields)) Then
            DR = DT_KondateHistory.NewRow
            DR.Item(clmKondateID) = DR_KondateStuffs.Item(clmKondateID).ToString
            DT_KondateHistory.Rows.Add(DR)
        Else
            DR = DT_KondateHistory.Rows.Find(fields)
        End If
        DR.Item(clmKondate) = DR_KondateStuffs.Item(clmKondate).ToString
        DR.Item(clmShokuzai) = DR_KondateStuffs.Item(clmShokuzai).ToString

        ' The source column is looked up by the literal name "Staffs", not by clmStaffs, so the
        ' staff table must carry a column of exactly that name.
        DR.Item(clmStaffs) = DR_KondateStuffs.Item("Staffs").ToString
        DR.Item(clmIsAllergyFriendly) = DR_KondateStuffs.Item(clmIsAllergyFriendly)


        DR.Item(clmMealServiceDay) = MealServiceDay
        DR.Item(clmFilePath) = FilePath
    End Sub
    Public Sub CheckExistsFile()
        For Each DR As DataRow In DT_KondateHistory.Rows
            ' A missing file only clears the stored path to an empty string; the history row
            ' itself stays.
            If Not File.Exists(DR.Item(clmFilePath).ToString) Then
                DR.Item(clmFilePath) = ""
            End If
        Next
    End Sub
    Public Sub LoadFile(ByVal DirectoryPath As String)
        If Directory.Exists(DirectoryPath) Then
            Dim targetFilePath As String = Path.Combine(DirectoryPath, DT_KondateHistory.TableName & ".xml")
            If File.Exists(targetFilePath) Then
                ' The deserialized table replaces the one built by SetDC, so its columns and key
                ' come from the file. If the file is absent, the current table is kept.
                DT_KondateHistory = General_Object.LoadObject_FromXml(GetType(DataTable), targetFilePath)
            End If
        End If

        '2025/04/08 Ver1.0.0.228↓
        If DT_KondateHistory.Columns.Contains(clmIsAllergyFriendly) = False Then
            Dim DC As DataColumn
            DC = New DataColumn(clmIsAllergyFriendly, GetType(String))
            DC.DefaultValue = False
            DT_KondateHistory.Columns.Add(DC)
            Dim insertIndex As Integer = DT_KondateHistory.Columns.IndexOf(clmStaffs) + 1
            DC.SetOrdinal(insertIndex)
        End If
        '↑2025/04/08 Ver1.0.0.228
    End Sub

    Public Sub SaveFile(ByVal DirectoryPath As String)
        ' Nothing is written when the folder is missing; unlike the constructor, this method does
        ' not create it.
        If Directory.Exists(DirectoryPath) Then
            Dim targetFilePath As String = Path.Combine(DirectoryPath, DT_KondateHistory.TableName & ".xml")
            General_Object.SaveObject_ToXml(DT_KondateHistory, targetFilePath)
        End If
    End Sub
End Class
