''' <summary>
''' Holds the header of a work schedule sheet (title, service day, work start and end times, display
''' interval) and a table of menu rows. Each menu row carries food items, a comma-separated staff
''' list, an allergy flag and a reference file path. The constructor resets the header, creates the
''' table and adds five blank rows. Staff entries across all rows share one running number:
''' GetHsKondateStaffRowIndex maps each menu ID and staff position to that number, and
''' GetKondateStaffSubIndex_fromStaffRowIndex maps a number back. The table is saved and loaded as
''' XML on its own, and UpdateDatatable brings tables loaded from older files up to the current
''' columns.
''' </summary>
Public Class MSP_HinagataInfo
    Public Sub New()
        Initialize()
        ' The loop runs for i = 0 through 4 and adds five blank rows. Initialize does not add
        ' them, so calling Initialize later leaves the table empty.
        Dim i As Integer = 0
        Do
            AddRow(Me.DT_KondateStaffs, "", "", "", "", False, "")
            i += 1
        Loop While i <= 4
    End Sub

    Public Sub Initialize()
        Me.IsNew = True
        Me._Title = "給食作業工程表"
        ' Every date is built from Today, so the service day is today at midnight and work runs
        ' from 7:30 to 11:30 on that day.
        Me._MealServiceDay = New Date(Today.Year, Today.Month, Today.Day)
        Me._WorkTime_Start = New Date(Today.Year, Today.Month, Today.Day, 7, 30, 0)
        Me._WorkTime_End = New Date(Today.Year, Today.Month, Today.Day, 11, 30, 0)
        Me._TimeDisplayInterval = 15
        ' The existing table is disposed and replaced, so a reference to the old DT_KondateStaffs
        ' taken earlier no longer points at the live table.
        If Not IsNothing(Me.DT_KondateStaffs) Then
            Me.DT_KondateStaffs.Dispose()
            Me.DT_KondateStaffs = Nothing
        End If
        CreateTable()
    End Sub
#Region "　フィールド"
    Private _Title As String = "給食作業工程表"
    Private _MealServiceDay As Date    'データテーブル参照時
    Private _WorkTime_Start As Date      '同上
    Private _WorkTime_End As Date
    Private _TimeDisplayInterval As Integer = 15
    Public IsNew As Boolean = True
#End Region
#Region "　プロパティ"
    Public Property Title As String
        Get
            Return Me._Title
        End Get
        Set(value As String)
            Me._Title = value
        End Set
    End Property
    Public Property MealServiceDay As Date
        Get
            Return Me._MealServiceDay
        End Get
        Set(value As Date)
            Me._MealServiceDay = value
        End Set
    End Property
    Public Property WorkTime_Start As Date
        Get
            Return Me._WorkTime_Start

        End Get
        Set(value As Date)
            Me._WorkTime_Start = value
        End Set
    End Property
    Public Property WorkTime_End As Date
        Get
            Return Me._WorkTime_End
        End Get

        Set(value As Date)
            Me._WorkTime_End = value
        End Set
    End Property
    Public Property TimeDisplayInterval As Integer
        Get
            Return Me._TimeDisplayInterval
        End Get

        Set(value As Integer)
            Me._TimeDisplayInterval = value
        End Set
    End Property
#End Region
#Region "　スキーマ"
    ''' <summary>
    ''' XmlIgnore leaves the table out of XML serialization of this object; its rows are written and
    ''' read through SaveTable_ToXML and LoadTable_FromXML instead.
    ''' </summary>
    <Xml.Serialization.XmlIgnore> Public DT_KondateStaffs As DataTable

    '設計上必要な定数定義
    Public Const ExtKondateStaffs As String = "xml"
    Public Const tblKondateStaffs As String = "KondateStaffs"
    Public Const clmKondateID As String = "KondateID"
    Public Const clmKondate As String = "Kondate"
    Public Const clmShokuzai As String = "Shokuzai"
    Public Const clmStaffs As String = "Staffs"
    Public Const clmIsAllergyFriendly As String = "IsAllergyFriendly"
    Public Const clmReferenceFilePath As String = "ReferenceFilePath"

#End Region
#Region "　KondateStaffテーブル関連"
    Public Sub CreateTable()
        Me.DT_KondateStaffs = New DataTable(tblKondateStaffs)

        SetDC_KondateStaff(Me.DT_KondateStaffs)
    End Sub
    Public Sub SetDC_KondateStaff(ByRef DT As DataTable)

        Dim clm As DataColumn

        clm = New DataColumn(clmKondateID, GetType(String))
        DT.Columns.Add(clm)

        clm = New DataColumn(clmKondate, GetType(String))
        DT.Columns.Add(clm)

        clm = New DataColumn(clmShokuzai, GetType(String))
        DT.Columns.Add(clm)

        clm = New DataColumn(clmStaffs, GetType(String))
        DT.Columns.Add(clm)

        clm = New DataColumn(clmIsAllergyFriendly, GetType(Boolean))
        ' Rows added without a value get False. UpdateDatatable fills this column in for tables
        ' that were loaded without it.
        clm.DefaultValue = False
        DT.Columns.Add(clm)

        clm = New DataColumn(clmReferenceFilePath, GetType(String))
        DT.Columns.Add(clm)

    End Sub

    Public Sub AddRow(ByRef DT As DataTable,
                      KondateID As String,
                      Kondate As String,
                      shokuzai As String,
                      Staffs As String,
                      IsAllergyFriendly As Boolean,
                      ReferenceFilePath As String)

        Dim dr As DataRow = DT.NewRow
        dr(clmKondateID) = KondateID
        dr(clmKondate) = Kondate
        dr(clmShokuzai) = shokuzai
        dr(clmStaffs) = Staffs
        ' All six values are assigned here, so no column default applies, and an empty string is
        ' stored as an empty string rather than DBNull.
        dr(clmIsAllergyFriendly) = IsAllergyFriendly
        dr(clmReferenceFilePath) = ReferenceFilePath
        DT.Rows.Add(dr)
    End Sub

    Public Function GetHsKondateStaffRowIndex() As Hashtable
        'Index: KondateStaffのKey（RowNo)
        'Value:KondateStaff_Staffにおけるnの値
        Dim hs As New Hashtable
        Dim index As Integer

        Dim dr As DataRow
        Dim tgtKondateID As String
        Dim tgtKey As String
        ' Each row gives one entry per comma-separated staff name, and an empty Staffs value still
        ' splits into one element, so every row takes at least one number. Example: K1 with "A,B"
        ' and K2 with "C" give K1\0 → 0, K1\1 → 1 and K2\0 → 2.
        For rNO = 0 To Me.DT_KondateStaffs.Rows.Count - 1
            dr = Me.DT_KondateStaffs.Rows(rNO)
            tgtKondateID = dr(clmKondateID).ToString
            For i = 0 To dr(clmStaffs).ToString.Split(",").Length - 1
                tgtKey = Me.GetKondateStaffKey(tgtKondateID, i)
                ' Two rows with the same menu ID build the same keys, and Hashtable.Add throws on
                ' a repeated key. The five blank rows from the constructor all share the empty ID.
                hs.Add(tgtKey, index)
                index += 1
            Next
        Next

        Return hs
    End Function
    ''' <summary>
    ''' Walks the rows in the same order and splits them the same way as GetHsKondateStaffRowIndex,
    ''' so it reverses that mapping: in the example there, 2 returns {K2, 0}.
    ''' </summary>
    Public Function GetKondateStaffSubIndex_fromStaffRowIndex(tgtStaffRowIndex As Object) As Object()
        Dim index As Integer = 0
        Dim dr As DataRow
        Dim tgtKondateID As String, tgtStaffIndex As Integer
        Dim result() As Object = Nothing
        For rNO = 0 To Me.DT_KondateStaffs.Rows.Count - 1
            dr = Me.DT_KondateStaffs.Rows(rNO)
            For i = 0 To dr(clmStaffs).ToString.Split(",").Length - 1
                ' The Object parameter is compared with an Integer through late binding. A number
                ' that the count never reaches leaves result as Nothing, which the caller must
                ' check.
                If tgtStaffRowIndex = index Then
                    tgtKondateID = dr(clmKondateID).ToString
                    tgtStaffIndex = i
                    result = {tgtKondateID, tgtStaffIndex}
                    Return result
                End If
                index += 1
            Next
        Next

        Return result
    End Function
    Public Function GetKondateStaffKey(KondateID As String,
                                            StaffIndex As Integer) As String
        ' The key joins the menu ID and the staff position with a backslash, as in K1\2.
        Return KondateID & "\" & StaffIndex
    End Function

#End Region
#Region "　現状引き継ぎ関連"


    ''' <summary>
    '''    テーブル情報のXMLファイル出力(Save to XML.)
    ''' </summary>
    ''' <param name="filePath"></param>
    Public Sub SaveTable_ToXML(filePath As String)
        Dim Filename As String = filePath
        Me.DT_KondateStaffs.WriteXml(Filename)
    End Sub
    ''' <summary>
    ''' テーブル情報のXMLファイル取込(Load from XML.)
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <exception cref="System.IO.FileNotFoundException"></exception>
    Public Sub LoadTable_FromXML(filePath As String)
        If System.IO.File.Exists(filePath) Then
            Me.DT_KondateStaffs.Clear()
            ' Clearing comes before ReadXml so the file replaces the current rows. The table must
            ' already have its columns, because SaveTable_ToXML writes no schema.
            Me.DT_KondateStaffs.ReadXml(filePath)
        Else
            '例外をスローする
            Throw New System.IO.FileNotFoundException("指定されたファイルが見つかりません。")
        End If
    End Sub

    'すでに作成されていた帳票データに発生している読み込み不具合についての対応

    ''' <summary>
    ''' Retrieve file -> Extend the structure of DT_KodateStaff
    ''' </summary>
    ''' <param name="DT"></param>
    Public Sub UpdateDatatable(ByRef DT As DataTable)

        ' Tables read from files written without the allergy flag lack this column, so it is added
        ' only when it is absent.
        If DT.Columns.Contains(clmIsAllergyFriendly) = False Then

            Dim clm = New DataColumn(clmIsAllergyFriendly, GetType(String))
            clm.DefaultValue = False
            DT.Columns.Add(clm)

            ' SetOrdinal places the new column right after Staffs, the position SetDC_KondateStaff
            ' gives it. If Staffs is absent, IndexOf returns -1 and the column goes first.
            Dim index As Integer = DT.Columns.IndexOf(clmStaffs) + 1
            clm.SetOrdinal(index)
        End If

        For Each row As DataRow In DT.Rows

            ' Every DBNull cell in the flag column gets the column default, whether the column was
            ' just added or came from the file.
            If IsDBNull(row(clmIsAllergyFriendly)) Then
                row(clmIsAllergyFriendly) = DT.Columns(clmIsAllergyFriendly).DefaultValue
            End If

        Next
    End Sub

#End Region

End Class
