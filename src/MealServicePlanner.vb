' Holds the planner's application state. It seeds a per-user settings folder from the SET folder
' beside the executable, runs the license check, and creates the config, facility, document,
' kondate-history, Dousenzu, Kouteihyou and history models. Every new, opened or saved file works
' in a fresh temporary working folder, whose DOC, KTH and DSZ subfolders are zipped into an .mspf
' archive or extracted from one. ApplyBasicInfomation copies the basic-information grid into
' HinagataInfo, the config and the Dousen kondate and shokuzai tables, keeping existing IDs.
' DataTable XML helpers, a generic table merge and settings inheritance from another installation
' complete the class.
Imports System.IO

Public Class MealServicePlanner
    Public LocalApplicationDataDirectory As String
    ''' <summary>
    ''' Per-user copy of the SET folder under local application data. After ChangeWorkDirectory
    ''' runs, IniDirectory, ConfigDirectory and KondateHistoryDirectory point beneath it, and
    ''' TempDirectory always lives beneath it.
    ''' </summary>
    Public WorkDirectory As String
    ''' <summary>
    ''' SET folder next to the executable. ChangeWorkDirectory copies it into WorkDirectory, and the
    ''' INI, CNF and KHS paths start out pointing here.
    ''' </summary>
    Public DefaultWorkDirectory As String
    Public IniDirectory As String
    Public ConfigDirectory As String
    Public KondateHistoryDirectory As String
    ''' <summary>
    ''' Set to True just before Application.Restart in Import_InheritSettings, so the shutdown that
    ''' follows can be told apart from a normal close.
    ''' </summary>
    Public IsForcedTermination As Boolean

    Public SEC As Security

    Public IniFile8 As Global.MealServicePlanner.IniFile8.IniFile

    Public Is64BitOperatingSystem As Boolean
    Public Is64BitProcess As Boolean

    Public ProcesserCount As Integer
    Public TotalPhysicalMemory As Long

    Public TempDirectory As String
    Public AppID As String
    ''' <summary>
    ''' Instance-specific temp root, TMP\APP_&lt;id&gt;. Every working folder (MSPF\MSPF_&lt;id&gt;)
    ''' and every ICF staging folder is created beneath it.
    ''' </summary>
    Public AppTempDirectory As String

    ''' <summary> アプリケーションの終了中フラグ </summary>
    Public IsCloseMainWindow As Boolean

    ''' <summary> システムデータをチェックするスイッチ </summary>
    Public IsCheckFile As Boolean

    ''' <summary> ファイルID </summary>
    Public WorkID As String
    ''' <summary> ファイル作業ディレクトリパス </summary>
    Public WorkDirPath As String
    ''' <summary> ファイルパス（MSPF） </summary>
    Public WorkFilePath As String
    ''' <summary> 現在開いているファイルパス（MSPF） </summary>
    Public FilePath_MSPF As String = ""

    Private _CNF As MSP_Config

    Public Property CNF As MSP_Config
        Get
            Return _CNF
        End Get
        Set(value As MSP_Config)
            _CNF = value
        End Set
    End Property

    Private _SST As MSP_Shisetsu

    Public Property SST As MSP_Shisetsu
        Get
            Return _SST
        End Get
        Set(value As MSP_Shisetsu)
            _SST = value
        End Set
    End Property

    Private _DOC As MSP_Document

    Public Property DOC As MSP_Document
        Get
            Return _DOC
        End Get
        Set(value As MSP_Document)
            _DOC = value
        End Set
    End Property

    Private _ZMN As MSP_Zumen

    Private _KHS As MSP_KondateHistory

    Public Property KHS As MSP_KondateHistory
        Get
            Return _KHS
        End Get
        Set(value As MSP_KondateHistory)
            _KHS = value
        End Set
    End Property

    Private _DSZ As MSP_Dousenzu

    Public Property DSZ As MSP_Dousenzu
        Get
            Return _DSZ
        End Get
        Set(value As MSP_Dousenzu)
            _DSZ = value
        End Set
    End Property

    Private _KTH As MSP_Kouteihyou

    Public Property KTH As MSP_Kouteihyou
        Get
            Return _KTH
        End Get
        Set(value As MSP_Kouteihyou)
            _KTH = value
        End Set
    End Property

    Private _HST As MSP_History

    Public Property HST As MSP_History
        Get
            Return _HST
        End Get
        Set(value As MSP_History)
            _HST = value
        End Set
    End Property


    ''' <summary>
    ''' Chooses which tab RefreshCurrentMode selects, and whether NewFile(...) records a Dousenzu
    ''' history entry. Until it is assigned it holds ZMN, the enum's zero value.
    ''' </summary>
    Public CurrentSystemMode As SystemMode

    Public Enum SystemMode
        ZMN
        DSZ
        KTH
    End Enum

    ''' <summary>
    ''' Makes sure the per-user SET folder exists, then fills it from the default SET folder without
    ''' touching files already there. After that it repoints the INI, CNF and KHS paths at the
    ''' per-user copy. The parameterless constructor calls this before Security and MSP_Config are
    ''' built, so both read the per-user files.
    ''' </summary>
    Public Sub ChangeWorkDirectory()
        Dim srcdir As String = DefaultWorkDirectory
        Dim tgtdir As String = WorkDirectory

        If Directory.Exists(tgtdir) = False Then
            Directory.CreateDirectory(tgtdir)
        End If

        ' Existing per-user files are kept. A setting the user changed therefore survives every
        ' start, and only files new in the default folder are added.
        CopyFile(srcdir, tgtdir)

        IniDirectory = Path.Combine(WorkDirectory, "INI")
        ConfigDirectory = Path.Combine(WorkDirectory, "CNF")
        KondateHistoryDirectory = Path.Combine(WorkDirectory, "KHS")
    End Sub

    ''' <summary>
    ''' Recursive copy that handles subfolders first, creating each missing one, and then the files
    ''' of the current level. Directory.GetDirectories throws DirectoryNotFoundException when
    ''' sourceFolder does not exist, so the default SET folder must be present.
    ''' </summary>
    Public Sub CopyFile(sourceFolder As String, destFolder As String)
        'フォルダの中をコピー
        For Each pathSource In System.IO.Directory.GetDirectories(sourceFolder)
            'pathSourceのディレクトリ名(フルパスではない)を取得し、destFolderへ追加する
            Dim pathTarget = System.IO.Path.Combine(destFolder, System.IO.Path.GetFileName(pathSource))
            If Not System.IO.Directory.Exists(pathTarget) Then
                System.IO.Directory.CreateDirectory(pathTarget)
            End If
            'フォルダをコピーする
            CopyFile(pathSource, pathTarget)
        Next

        'ファイルをコピーする
        For Each filePath In System.IO.Directory.GetFiles(sourceFolder)
            'filePathのファイル名(フルパスではない)を取得し、destFolderへ追加する
            Dim filePathTarget = System.IO.Path.Combine(destFolder, System.IO.Path.GetFileName(filePath))
            ' Copy only when the target is absent. With overwrite False and this check, an
            ' existing file is never replaced.
            If Not System.IO.File.Exists(filePathTarget) Then
                System.IO.File.Copy(filePath, filePathTarget, False)
            End If
        Next
    End Sub
    ''' <summary>
    ''' The order is significant. The paths first point at the startup SET folder,
    ''' ChangeWorkDirectory then repoints them at the per-user copy, and only afterwards are
    ''' Security and MSP_Config created from those paths. Initialize comes last because it uses
    ''' _DOC, _KTH, _DSZ and _HST.
    ''' </summary>
    Public Sub New()
        LocalApplicationDataDirectory = General_Path.GetPath_LocalApplicationData
        WorkDirectory = Path.Combine(LocalApplicationDataDirectory, "PriviTra\給食プランナー\SET")

        DefaultWorkDirectory = Path.Combine(Application.StartupPath, "SET")

        IniDirectory = Path.Combine(DefaultWorkDirectory, "INI")
        ConfigDirectory = Path.Combine(DefaultWorkDirectory, "CNF")

        KondateHistoryDirectory = Path.Combine(DefaultWorkDirectory, "KHS")

        IsForcedTermination = False

        Is64BitOperatingSystem = Environment.Is64BitOperatingSystem
        Is64BitProcess = Environment.Is64BitProcess

        ProcesserCount = Environment.ProcessorCount
        TotalPhysicalMemory = My.Computer.Info.TotalPhysicalMemory

        ' TempDirectory is built from WorkDirectory, so temporary working files go under the
        ' per-user folder, not beside the executable.
        TempDirectory = Path.Combine(WorkDirectory, "TMP")
        AppID = "APP_" + General.GetID()
        AppTempDirectory = Path.Combine(TempDirectory, AppID)

        IsCloseMainWindow = False

        IsCheckFile = False

        ' Must run before the Security and MSP_Config constructors below. Otherwise they would be
        ' given the startup-folder INI and CNF paths set a few lines above.
        ChangeWorkDirectory()

        SEC = New Security(IniDirectory) 'SEC.iniのパス
        ' Uses StartUp.FrmMain.Icon, so the main form must already exist when this constructor
        ' runs.
        SEC.CheckSecurity(StartUp.FrmMain.Icon, "ライセンス情報")

        _CNF = New MSP_Config(ConfigDirectory)

        _SST = New MSP_Shisetsu(True)
        _KHS = New MSP_KondateHistory

        _DOC = New MSP_Document()
        _DOC.Initialize()

        _KTH = New MSP_Kouteihyou()
        _DSZ = New MSP_Dousenzu()
        _HST = New MSP_History()

        ' Initialize dereferences _DOC, _KTH, _DSZ and _HST, so it has to follow their creation.
        Initialize()
    End Sub

    ''' <summary>
    ''' The argument is never read. Unlike the parameterless constructor, this one skips
    ''' ChangeWorkDirectory and the license check, so the INI, CNF and KHS paths stay on the SET
    ''' folder beside the executable. The temp and working folders are still derived from
    ''' WorkDirectory.
    ''' </summary>
    Public Sub New(isReadOnry As Object)
        LocalApplicationDataDirectory = General_Path.GetPath_LocalApplicationData
        WorkDirectory = Path.Combine(LocalApplicationDataDirectory, "PriviTra\給食プランナー\SET")

        DefaultWorkDirectory = Path.Combine(Application.StartupPath, "SET")

        IniDirectory = Path.Combine(DefaultWorkDirectory, "INI")
        ConfigDirectory = Path.Combine(DefaultWorkDirectory, "CNF")

        KondateHistoryDirectory = Path.Combine(DefaultWorkDirectory, "KHS")

        IsForcedTermination = False

        Is64BitOperatingSystem = Environment.Is64BitOperatingSystem
        Is64BitProcess = Environment.Is64BitProcess

        ProcesserCount = Environment.ProcessorCount
        TotalPhysicalMemory = My.Computer.Info.TotalPhysicalMemory

        TempDirectory = Path.Combine(WorkDirectory, "TMP")
        AppID = "APP_" + General.GetID()
        AppTempDirectory = Path.Combine(TempDirectory, AppID)

        IsCloseMainWindow = False

        IsCheckFile = False

        SEC = New Security(IniDirectory) 'SEC.iniのパス

        _CNF = New MSP_Config(ConfigDirectory)

        _SST = New MSP_Shisetsu(True)
        _KHS = New MSP_KondateHistory

        _DOC = New MSP_Document()
        _DOC.Initialize()

        _KTH = New MSP_Kouteihyou()
        _DSZ = New MSP_Dousenzu()
        _HST = New MSP_History

        Initialize()
    End Sub

    ''' <summary>
    ''' Resets the session to an empty, unsaved document. It clears the current file path and
    ''' creates a new working folder through SetWorkFile. It then reinitializes each layout before
    ''' its model, and finally points floor-image copies at the new ZMN\RSC folder. Constructors,
    ''' both NewFile overloads and OpenFile(path) call it. The previous working folder is left on
    ''' disk.
    ''' </summary>
    Public Sub Initialize()
        FilePath_MSPF = ""
        SetWorkFile()
        _DOC.Initialize()
        _KTH.Layout.Initialize()
        _KTH.Initialize()
        _DSZ.Layout.Initialize()
        _DSZ.Initialize()
        _HST.Initialize()

        ' SubDir_ZMN is already "ZMN" here, because VB runs instance field initializers before the
        ' constructor body. The image directory is tied to the WorkDirPath current at this moment.
        _DSZ.FloorImgSet.SetCopyImageDirectory(Path.Combine(WorkDirPath, SubDir_ZMN + "\RSC"))
    End Sub

    ''' <summary>
    ''' Asks to save first when IsNeedSaveMessage is True. Yes keeps reopening the save dialog while
    ''' SaveFile reports Retry, and stops on OK or Cancel. A cancelled save or a closed prompt
    ''' cancels the new file, while No continues without saving. On success the models are reset,
    ''' the tool panels and both layouts are refreshed, and IsCheckFile is raised, so later new or
    ''' open commands prompt as well.
    ''' </summary>
    Public Sub NewFile()
        Dim IsCancel As Boolean

        If IsNeedSaveMessage() = True Then
            Dim result As DialogResult
            Using frm As New frmSaveAlartDialog()
                frm.Text = My.Application.Info.Title
                frm.lblPrompt.Text = "新規作成を行う前にファイルに保存しますか？"
                Select Case frm.ShowDialog()
                    Case DialogResult.Yes
                        Do
                            If File.Exists(FilePath_MSPF) = True Then
                                result = SaveFile(False)
                            Else
                                result = SaveFile(False)
                            End If

                            ' Retry comes from a failed save in SaveFile(path), so the loop shows
                            ' the save dialog again. Cancel comes from the user closing the file
                            ' dialog.
                            If result = DialogResult.Retry Then
                            ElseIf result = DialogResult.Cancel Then
                                IsCancel = True
                                Exit Do
                            Else
                                Exit Do
                            End If
                        Loop

                    Case DialogResult.No
                    Case Else
                        IsCancel = True
                End Select
            End Using
        End If

        If IsCancel = False Then
            Initialize()
            StartUp.FrmMain.SetUcTool_LabelItems()
            StartUp.FrmMain.SetUcTool_KuikiItems()
            StartUp.FrmMain.SetUcTool_DosenItems()
            StartUp.MSP.KTH.Layout.RefreshKouteihyou()
            StartUp.MSP.DSZ.Layout.RefreshDousenzu()
            StartUp.FrmMain.tbcMain.Visible = True
            ' Clearing the selection first makes the next assignment a real change, even when the
            ' basic-information tab was already selected.
            StartUp.FrmMain.tbcMain.SelectedTab = Nothing
            StartUp.FrmMain.tbcMain.SelectedTab = StartUp.FrmMain.tbpBasicInformation

            StartUp.FrmMain.Text = My.Application.Info.Title

            IsCheckFile = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the basic-information control, hidden while it is filled, and resets its change flags
    ''' first. A new HinagataInfo takes its title and day from DOC and its times and interval from
    ''' CNF. A saved one restores its own values and one grid row per DT_KondateStaffs row.
    ''' </summary>
    Public Sub SetUcBasicInfomation()
        Dim UC = StartUp.FrmMain.UcBasicInformation
        UC.Visible = False
        UC.dgvKondateInfo.Rows.Clear()
        UC.IsDeletedRowdata = False
        UC.IsChanged = False

        Dim HI As MSP_HinagataInfo = StartUp.MSP.KTH.HinagataInfo
        Dim DSN_KT As MSP_DousenDefine_Kondate = StartUp.MSP.DSZ.DousenDefine_Kondate
        Dim DSN_SZ As MSP_DousenDefine_Shokuzai = StartUp.MSP.DSZ.DousenDefine_Shokuzai

        If HI.IsNew = True Then
            UC.txtTitle.Text = StartUp.MSP.DOC.ShisetsuName & " 給食作業工程表"
            UC.dtpMealServiceDay.Value = StartUp.MSP.DOC.MealServiceDay

            UC.txtStartHour.Text = StartUp.MSP.CNF.WorkStartTime.Hour
            ' Minutes are zero-padded and hours are not. A start of 8:05 shows "8" and "05".
            UC.txtStartMinute.Text = Format(StartUp.MSP.CNF.WorkStartTime.Minute, "00")

            UC.txtEndHour.Text = StartUp.MSP.CNF.WorkEndTime.Hour
            UC.txtEndMinute.Text = Format(StartUp.MSP.CNF.WorkEndTime.Minute, "00")

            ' Combo items are "<minutes>分" strings, so an interval of 15 is looked up as "15分". A
            ' value not in the list falls back to the first item.
            Dim cmbIndex As Integer = UC.cmbTimeDisplayInterval.Items.IndexOf(StartUp.MSP.CNF.TimeDisplayInterval & "分")
            If cmbIndex > -1 Then
                UC.cmbTimeDisplayInterval.SelectedIndex = cmbIndex
            Else
                UC.cmbTimeDisplayInterval.SelectedIndex = 0
            End If
        Else
            UC.txtTitle.Text = HI.Title
            UC.dtpMealServiceDay.Value = HI.MealServiceDay

            UC.txtStartHour.Text = HI.WorkTime_Start.Hour
            UC.txtStartMinute.Text = Format(HI.WorkTime_Start.Minute, "00")

            UC.txtEndHour.Text = HI.WorkTime_End.Hour
            UC.txtEndMinute.Text = Format(HI.WorkTime_End.Minute, "00")

            Dim cmbIndex As Integer = UC.cmbTimeDisplayInterval.Items.IndexOf(HI.TimeDisplayInterval & "分")
            If cmbIndex > -1 Then
                UC.cmbTimeDisplayInterval.SelectedIndex = cmbIndex
            Else
                UC.cmbTimeDisplayInterval.SelectedIndex = 0
            End If

            ' Each grid cell is filled by column name from the same-named DataRow column. The grid
            ' must therefore have KondateID, Kondate, Shokuzai, Staffs and IsAllergyFriendly
            ' columns.
            For Each DR As DataRow In HI.DT_KondateStaffs.Rows
                Dim Row As New DataGridViewRow
                Row.CreateCells(UC.dgvKondateInfo)

                Dim ColIndex As Integer
                ColIndex = UC.dgvKondateInfo.Columns("KondateID").Index
                Row.Cells(ColIndex).Value = DR("KondateID").ToString
                ColIndex = UC.dgvKondateInfo.Columns("Kondate").Index
                Row.Cells(ColIndex).Value = DR("Kondate").ToString
                ColIndex = UC.dgvKondateInfo.Columns("Shokuzai").Index
                Row.Cells(ColIndex).Value = DR("Shokuzai").ToString
                ColIndex = UC.dgvKondateInfo.Columns("Staffs").Index
                Row.Cells(ColIndex).Value = DR("Staffs").ToString
                ColIndex = UC.dgvKondateInfo.Columns("IsAllergyFriendly").Index
                Row.Cells(ColIndex).Value = DR("IsAllergyFriendly")

                UC.dgvKondateInfo.Rows.Add(Row)
            Next
        End If
        UC.Visible = True
    End Sub

    ''' <summary>
    ''' Writes the edited basic information back. HinagataInfo is rebuilt from the control and the
    ''' times become the CNF defaults. Grid rows become DT_KondateStaffs rows, and the Dousen
    ''' kondate and shokuzai tables are cleared and rebuilt from those rows, keeping earlier
    ''' shokuzai IDs and extra column values. Kondate with an existing reference file go to
    ''' MSP_KondateMerge instead. Data unrelated to the kept IDs is dropped, staff rows are
    ''' remapped, history is recorded for both modes, and the views are refreshed.
    ''' </summary>
    Public Sub ApplyBasicInfomation()
        Dim UC = StartUp.FrmMain.UcBasicInformation
        Dim HI As MSP_HinagataInfo = StartUp.MSP.KTH.HinagataInfo
        Dim DSN_KT As MSP_DousenDefine_Kondate = StartUp.MSP.DSZ.DousenDefine_Kondate
        Dim DSN_SZ As MSP_DousenDefine_Shokuzai = StartUp.MSP.DSZ.DousenDefine_Shokuzai
        HI.Initialize()
        HI.Title = UC.txtTitle.Text
        Dim MealServiceDay As Date = UC.dtpMealServiceDay.Value
        ' Both times share the meal-service date. Val turns blank text into 0, so an empty minute
        ' box gives :00. An hour outside 0–23 or a minute outside 0–59 makes the Date constructor
        ' throw.
        Dim WorkTime_Start As New Date(MealServiceDay.Year, MealServiceDay.Month, MealServiceDay.Day, Val(UC.txtStartHour.Text), Val(UC.txtStartMinute.Text), 0)
        Dim WorkTime_End As New Date(MealServiceDay.Year, MealServiceDay.Month, MealServiceDay.Day, Val(UC.txtEndHour.Text), Val(UC.txtEndMinute.Text), 0)
        HI.MealServiceDay = MealServiceDay
        StartUp.MSP.DOC.MealServiceDay = MealServiceDay
        HI.WorkTime_Start = WorkTime_Start
        HI.WorkTime_End = WorkTime_End
        ' Strips the unit from the combo text, so "15分" becomes 15.
        HI.TimeDisplayInterval = Val(UC.cmbTimeDisplayInterval.Text.Replace("分", ""))

        '工程表全体設定
        StartUp.MSP.CNF.WorkStartTime = HI.WorkTime_Start
        StartUp.MSP.CNF.WorkEndTime = HI.WorkTime_End
        StartUp.MSP.CNF.TimeDisplayInterval = HI.TimeDisplayInterval
        ' Persisting CNF makes these values the starting times and interval that
        ' SetUcBasicInfomation shows for the next new HinagataInfo.
        StartUp.MSP.CNF.Save()

        '工程表　献立を保管
        For Each R As DataGridViewRow In UC.dgvKondateInfo.Rows
            ' Skips the grid's empty placeholder row for new entries, so it never becomes a
            ' DataRow.
            If R.IsNewRow = True Then Continue For
            Dim DR As DataRow = HI.DT_KondateStaffs.NewRow
            For Each Col As DataGridViewColumn In UC.dgvKondateInfo.Columns
                If Col.Name = "KondateID" Then
                    ' A row typed without an ID gets a fresh kondate ID here. That ID is what
                    ' links the row to its Dousen kondate and shokuzai rows below.
                    If IsNothing(R.Cells(Col.Name).Value) = True OrElse R.Cells(Col.Name).Value = "" Then
                        DR(Col.Name) = StartUp.MSP.DSZ.DousenDefine_Kondate.GetNewID
                    Else
                        DR(Col.Name) = R.Cells(Col.Name).Value.ToString
                    End If
                Else
                    ' A null checkbox cell becomes False, so the Boolean cast when the Dousen
                    ' tables are rebuilt always gets a value. Other null cells become "".
                    If IsNothing(R.Cells(Col.Name).Value) = True Then
                        If Col.Name = "IsAllergyFriendly" Then
                            DR(Col.Name) = False
                        Else
                            DR(Col.Name) = ""
                        End If
                    Else
                        If Col.Name = "Shokuzai" Then
                            ' Full-width separators are normalized. "A、B／C" is stored as "A,B/C",
                            ' which the later split on "/" turns into the two shokuzai "A,B" and
                            ' "C".
                            DR(Col.Name) = R.Cells(Col.Name).Value.ToString.Replace("、", ",").Replace("／", "/")
                        ElseIf Col.Name = "Staffs" Then
                            DR(Col.Name) = R.Cells(Col.Name).Value.ToString.Replace("、", ",")

                        ElseIf Col.Name = "KondateHistoryButton" Then
                        Else
                            ' Every other grid column is copied as is into the same-named DataRow
                            ' column. The history-button column above writes nothing.
                            DR(Col.Name) = R.Cells(Col.Name).Value
                        End If
                    End If
                End If
            Next
            HI.DT_KondateStaffs.Rows.Add(DR)
        Next
        '工程表の作業名を更新させる
        Dim DT_KT_RowIndexHS As Hashtable = HI.GetHsKondateStaffRowIndex()

        '献立、食材を保管
        '今ある情報を一時保存　定型情報だけインポート
        Dim HSKT_ID As New Hashtable
        ' Maps "KondateID\ShokuzaiName" to the current Shokuzai_ID, keeping the first ID when a
        ' pair repeats. If kondate K1 already has shokuzai "A" as S9, re-applying K1 with "A"
        ' reuses S9, so Dousen data tied to S9 is kept.
        Dim KTID As String
        For Each DR As DataRow In DSN_SZ.DT_DsnShokuzai.Rows
            Dim KondateID As String = DR("Shokuzai_KondateID").ToString
            Dim ShokuzaiID As String = DR("Shokuzai_ID").ToString
            Dim SZName As String = DR.Item("Shokuzai")
            KTID = KondateID & "\" & SZName
            If HSKT_ID.ContainsKey(KTID) = False Then
                HSKT_ID.Add(KTID, ShokuzaiID)
            End If
        Next

        ' The copies are taken before the tables are cleared, so ApplyBackupDataRow can put back
        ' each rebuilt row's earlier column values.
        Dim DT_DsnKondateBackup As DataTable = DSN_KT.DT_DsnKondate.Copy()
        Dim DT_DsnShokuzaiBackup As DataTable = DSN_SZ.DT_DsnShokuzai.Copy()

        ' Clearing means a kondate or shokuzai removed from the grid simply is not re-added.
        DSN_KT.DT_DsnKondate.Rows.Clear()
        DSN_SZ.DT_DsnShokuzai.Rows.Clear()

        Dim MERGE As New MSP_KondateMerge

        ' Collects every ID to keep: each kondate ID from the grid here, and each shokuzai ID
        ' after the loop. MERGE.DeleteUnrelationalDatas gets the set.
        Dim HashSet As New HashSet(Of String)
        For Each DR As DataRow In HI.DT_KondateStaffs.Rows
            Dim KondateID As String = DR("KondateID").ToString
            Dim Kondate As String = DR("Kondate").ToString
            Dim IsAllergyFriendly As Boolean = DR("IsAllergyFriendly")
            ' When the grid has no ReferenceFilePath column the DataRow holds DBNull, which
            ' ToString turns into "". File.Exists("") is False, so the row is built from the grid
            ' text.
            Dim ReferenceFilePath As String = DR("ReferenceFilePath").ToString
            HashSet.Add(KondateID)
            If File.Exists(ReferenceFilePath) = True Then
                MERGE.OpenReferenceFile(ReferenceFilePath, KondateID, DT_KT_RowIndexHS)
            Else
                ' Adds the fresh kondate row, then copies its earlier values back from the backup
                ' while keeping the name just entered.
                DSN_KT.AddDR(KondateID, Kondate, IsAllergyFriendly)

                ApplyBackupDataRow(DT_DsnKondateBackup, DSN_KT.DT_DsnKondate, KondateID)

                Dim ShokuzaiAry() As String = DR("Shokuzai").ToString.Split({"/"}, StringSplitOptions.None)
                For Each Shokuzai As String In ShokuzaiAry
                    ' Empty pieces are skipped, so "A//B/" yields only A and B.
                    If Shokuzai <> "" Then
                        Dim DN As DataRow = DSN_SZ.DT_DsnShokuzai.NewRow
                        Dim ShokuzaiID As String
                        Dim KondateShokuzaiID As String = KondateID & "\" & Shokuzai
                        If HSKT_ID.ContainsKey(KondateShokuzaiID) = True Then
                            ShokuzaiID = HSKT_ID.Item(KondateShokuzaiID)
                        Else
                            ShokuzaiID = StartUp.MSP.DSZ.DousenDefine_Shokuzai.GetNewID()
                        End If
                        DSN_SZ.AddDR(ShokuzaiID, Shokuzai, KondateID, IsAllergyFriendly)

                        ' Same restore for the shokuzai row. Earlier values return under the
                        ' reused ID and the new name stays.
                        ApplyBackupDataRow(DT_DsnShokuzaiBackup, DSN_SZ.DT_DsnShokuzai, ShokuzaiID)
                    End If
                Next
            End If
        Next

        ' Reads the shokuzai table after the loop, so the IDs of every row now present are kept,
        ' whichever branch added them.
        For Each DR As DataRow In DSN_SZ.DT_DsnShokuzai.Rows
            HashSet.Add(DR("Shokuzai_ID").ToString)
        Next

        MERGE.DeleteUnrelationalDatas(HashSet)
        ' Unrelated data is removed first and work times are updated afterwards, in that order.
        MERGE.UpdateWorkTime()

        '作業者変更し
        StartUp.MSP.KTH.KouteihyouItems.SetStaffRowIndex(DT_KT_RowIndexHS)
        ' Items and labels are remapped with the same staff row-index table, taken from
        ' HinagataInfo after DT_KondateStaffs was rebuilt.
        StartUp.MSP.KTH.KouteihyouLabels.SetStaffRowIndex(DT_KT_RowIndexHS)

        ' From now on SetUcBasicInfomation shows the stored values instead of the CNF defaults.
        HI.IsNew = False

        '適用後の状態を両画面の履歴に登録（最初の編集を元に戻せるように）
        HST.AddHistory(SystemMode.DSZ)
        HST.AddHistory(SystemMode.KTH)

        ' True disposes the toolbox, so it is rebuilt for the new kondate and shokuzai set.
        RefreshCurrentMode(True)
    End Sub


    ''' <summary>
    ''' 連携値を更新したとき、連携先の値をバックアップから復元（対象は献立名と食材名のみ）
    ''' 
    ''' バックアップがない場合CSV選択肢を選択した状態として残るため
    ''' </summary>
    Public Sub ApplyBackupDataRow(srcDT As DataTable, ByRef tgtDT As DataTable, ID As String)
        ' Overwrites the matching target row with the whole backup row and then restores only the
        ' target's name. Backup K1 ("Old", X) and target K1 ("New", Y) end as ("New", X). Nothing
        ' changes when either row is missing or the table name is neither DousenKondate nor
        ' DousenShokuzai. Rows.Find needs a primary key on both tables.
        Dim srcDR As DataRow = srcDT.Rows.Find(ID)
        Dim tgtDR As DataRow = tgtDT.Rows.Find(ID)
        If IsNothing(srcDR) = False AndAlso IsNothing(tgtDR) = False Then
            Select Case tgtDT.TableName
                Case "DousenKondate"
                    Dim Kondate As String = tgtDR("Kondate").ToString
                    ' ItemArray assignment relies on matching column layout. The backups are
                    ' Copy() of these same tables, so the columns line up.
                    tgtDR.ItemArray = srcDR.ItemArray
                    tgtDR("Kondate") = Kondate
                Case "DousenShokuzai"
                    Dim Shokuzai As String = tgtDR("Shokuzai").ToString
                    tgtDR.ItemArray = srcDR.ItemArray
                    tgtDR("Shokuzai") = Shokuzai
                Case Else
                    Exit Sub
            End Select


        End If
    End Sub

    ''' <summary>
    ''' Resets the session and fills DOC with the given facility details. It adds the facility to
    ''' the master table and writes the master file immediately. In Dousenzu mode it also records a
    ''' starting history entry. The window title shows the facility name.
    ''' </summary>
    Public Sub NewFile(ShisetsuName As String, ShisetsuCode As String, Address As String, MealServiceDay As Date, Author As String)
        Initialize()
        _DOC.ShisetsuName = ShisetsuName
        _DOC.ShisetsuCode = ShisetsuCode
        _DOC.Address = Address
        _DOC.MealServiceDay = MealServiceDay
        _DOC.Author = Author

        _SST.AddDR(_SST.DT_Shisetsu, ShisetsuCode, ShisetsuName, Address)
        _SST.SaveTable(_SST.FilePath_Master, _SST.DT_Shisetsu)

        Select Case CurrentSystemMode
            Case SystemMode.DSZ
                HST.AddHistory(SystemMode.DSZ)
            Case SystemMode.KTH
        End Select
        StartUp.FrmMain.Text = My.Application.Info.Title & "    [" & ShisetsuName & "]"
    End Sub

    Public Sub NewFile_Default()
        ' The arguments are read from DOC before NewFile calls Initialize, so they come from DOC's
        ' state at the time of the call.
        NewFile(_DOC.DefaultShisetsuName, _DOC.DefaultShisetsuCode, _DOC.DefaultAddress, _DOC.DefaultMealServiceDay, _DOC.DefaultAuthor)
    End Sub


    ''' <summary>
    ''' アプリケーション設定の変更後の復元
    ''' </summary>
    Public Sub RefreshCurrentMode(ByVal IsResetToolBox As Boolean)
        StartUp.FrmMain.tbcMain.Visible = True
        If IsResetToolBox = True Then
            If IsNothing(StartUp.ucToolBox) = False Then
                StartUp.ucToolBox.Dispose()
                StartUp.ucToolBox = Nothing
            End If
        End If

        StartUp.FrmMain.SetUcTool_LabelItems()
        StartUp.FrmMain.SetUcTool_KuikiItems()
        StartUp.FrmMain.SetUcTool_DosenItems()

        StartUp.MSP.KTH.Layout.RefreshKouteihyou()
        StartUp.MSP.DSZ.Layout.RefreshDousenzu()

        Select Case StartUp.MSP.CurrentSystemMode
            Case SystemMode.ZMN
            Case SystemMode.DSZ
                StartUp.FrmMain.tbcMain.SelectedTab = StartUp.FrmMain.tbcMain.TabPages("tbpDousenzu")
            Case SystemMode.KTH
                StartUp.FrmMain.tbcMain.SelectedTab = StartUp.FrmMain.tbcMain.TabPages("tbpKouteihytou")
        End Select
    End Sub

#Region "作業フォルダ"


    ''' <summary> 作業ファイル情報 </summary>
    Public Sub SetWorkFile()
        WorkID = "MSPF_" + General.GetID()

        WorkDirPath = Path.Combine(AppTempDirectory, "MSPF\" + WorkID)

        CreateWorkDirectory()
    End Sub

    ''' <summary> データ作業用ディレクトリを作成 </summary>
    Public Sub CreateWorkDirectory()
        If Directory.Exists(WorkDirPath) = False Then
            Directory.CreateDirectory(WorkDirPath)
        End If

        Dim WorkSubDirectory As String
        For Each SubDir In ArySubDir
            WorkSubDirectory = Path.Combine(WorkDirPath, SubDir)
            If Directory.Exists(WorkSubDirectory) = False Then
                Directory.CreateDirectory(WorkSubDirectory)
            End If
        Next
    End Sub
#End Region

#Region "保存"

    ''' <summary> ファイル保存 </summary>
    Public Function SaveFile(IsCompletedFile As Boolean) As DialogResult
        Using frm As New SaveFileDialog()
            frm.Title = "名前を付けてファイルに保存"
            frm.Filter = "給食プランナーファイル（*.mspf）|*.mspf"
            If File.Exists(FilePath_MSPF) = True Then
                '保存後は右クリックメニューの名前を付けて保存しか機能しないため
                'ここではコピーのチェックは無し
                If Path.GetExtension(FilePath_MSPF).ToUpper = ".MSPF" Then     '（.mspf）
                    ' For C:\a\plan.mspf the dialog opens in C:\a with "plan". The extension test
                    ' is upper-cased, so ".MsPf" also qualifies.
                    frm.InitialDirectory = Path.GetDirectoryName(FilePath_MSPF)
                    frm.FileName = Path.GetFileNameWithoutExtension(FilePath_MSPF)
                Else
                    frm.FileName = Path.GetFileNameWithoutExtension(FilePath_MSPF) + " のコピー"
                End If
            Else
                frm.FileName = ""
            End If
            If frm.ShowDialog() = DialogResult.OK Then
                Return SaveFile(frm.FileName, IsCompletedFile)
            Else
                Return DialogResult.Cancel
            End If
        End Using
    End Function

    ''' <summary> ファイル保存 </summary>
    Public Function SaveFile(FilePath As String, IsCompletedFile As Boolean) As DialogResult
        Try
            ' SetWorkFile gives a new, empty working folder, so the archive holds only what this
            ' save writes. Files extracted by an earlier open are not included.
            SetWorkFile()
            Dim OutputTimeStamp As String = Format(Now, "yyyyMMddHHmmss")

            Dim FileName = Path.GetFileNameWithoutExtension(FilePath)

            '作業用ディレクトリ作成
            CreateWorkDirectory()

            ' Stamps the running version. OpenFile treats a document without a version as
            ' incompatible.
            DOC.Version = General.GetApplicationVersion
            '文書情報
            Dim DirPath = Path.Combine(WorkDirPath, SubDir_DOC)
            Dim FilePath_DOC = Path.Combine(DirPath, SubDir_DOC & ".xml")
            SerializeXml(FilePath_DOC, _DOC, _DOC.GetType)

            DirPath = Path.Combine(WorkDirPath, SubDir_KTH)
            KTH.SaveFiles(DirPath)

            DirPath = Path.Combine(WorkDirPath, SubDir_DSZ)
            DSZ.SaveFiles(DirPath)

            ' The whole working folder is handed to the zip helper, including the subfolders this
            ' method writes nothing into.
            Call General_ZipArchive.Zip_CreateFromDirectoryByContents(FilePath, WorkDirPath)

            FilePath_MSPF = FilePath
            StartUp.FrmMain.Text = My.Application.Info.Title & "    [" & FileName & "]"

            StartUp.MSP.KHS.UpdateKondateHistory(FilePath)
            ' The history is written to KondateHistoryDirectory, which is the per-user KHS folder
            ' when the parameterless constructor ran.
            StartUp.MSP.KHS.SaveFile(StartUp.MSP.KondateHistoryDirectory)

            MessageBox.Show(StartUp.FrmMain, "ファイルを保存しました。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(StartUp.FrmMain, "ファイルの保存ができませんでした。" & vbCrLf & vbCrLf & "エラーメッセージ ：" & ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return DialogResult.Retry
        End Try
    End Function

    ''' <summary> 本番データ作成 </summary>
    Public Sub CreateCompletedData(SaveFileName As String, IsCompletedFile As Boolean, TimeStamp As String)
        If IsCompletedFile = True Then
            Dim DirPath = Path.Combine(AppTempDirectory, SubDir_ICF & "\" & SubDir_ICF & "_" & General.GetID())
            Dim SRC As String
            Dim TGT As String
            Dim ToOverWrite As Boolean = True
            For Each DirName In ArySubDir
                If DirName = SubDir_ICF Then
                Else
                    SRC = Path.Combine(WorkDirPath, DirName)
                    TGT = Path.Combine(DirPath, DirName)
                    Call CopyDirectory(SRC, TGT, ToOverWrite)
                End If
            Next

            Dim zipDirPath As String = Path.Combine(WorkDirPath, SubDir_ICF)
            Dim SaveFilePath As String = Path.Combine(zipDirPath, SaveFileName & ".icf")
            '始めに空にする
            If System.IO.Directory.Exists(zipDirPath) = True Then
                Dim Files = Directory.GetFiles(zipDirPath)
                For Each existingFile In Files
                    File.Delete(existingFile)
                Next
            End If
            Call General_ZipArchive.Zip_CreateFromDirectoryByContents(SaveFilePath, DirPath)

        End If
    End Sub

    ''' <summary>
    ''' Recursively mirrors a folder tree, creating target folders as needed. Files are always
    ''' copied with overwrite, whatever IsFileCopy holds.
    ''' </summary>
    Public Sub CopyDirectory(DirPath_SRC As String, DirPath_TGT As String, IsFileCopy As Boolean)
        If Not (System.IO.Directory.Exists(DirPath_TGT)) Then
            System.IO.Directory.CreateDirectory(DirPath_TGT)
        End If
        Dim dirName As String
        Dim DirPath_TGT_Child As String

        'フォルダの中をコピー
        For Each DirPath_SRC_Parent In System.IO.Directory.GetDirectories(DirPath_SRC)
            'pathSourceのディレクトリ名(フルパスではない)を取得し、destFolderへ追加する
            dirName = System.IO.Path.GetFileName(DirPath_SRC_Parent)
            DirPath_TGT_Child = System.IO.Path.Combine(DirPath_TGT, dirName)
            Call CopyDirectory(DirPath_SRC_Parent, DirPath_TGT_Child, IsFileCopy)
        Next

        Dim fileName As String
        Dim FilePath_TGT_Child As String
        'ファイルをコピーする
        For Each FilePath_SRC_Parent In System.IO.Directory.GetFiles(DirPath_SRC)
            'filePathのファイル名(フルパスではない)を取得し、destFolderへ追加する
            fileName = System.IO.Path.GetFileName(FilePath_SRC_Parent)
            FilePath_TGT_Child = System.IO.Path.Combine(DirPath_TGT, fileName)
            System.IO.File.Copy(FilePath_SRC_Parent, FilePath_TGT_Child, True)
        Next
    End Sub

#End Region

#Region "開く"

    ''' <summary> ファイルを開く </summary>
    Public Sub OpenFile()
        Dim IsCancel As Boolean
        '変更後のダイアログ表示
        If IsNeedSaveMessage() = True Then
            Dim result As DialogResult
            Using frm As New frmSaveAlartDialog()
                frm.Text = My.Application.Info.Title
                frm.lblPrompt.Text = "別のファイルを開く前に [ " & DOC.ShisetsuName & " ] の内容をファイルに保存しますか？"
                Select Case frm.ShowDialog()
                    Case DialogResult.Yes
                        Do
                            If File.Exists(FilePath_MSPF) = True Then
                                result = SaveFile(False)
                            Else
                                result = SaveFile(False)
                            End If

                            If result = DialogResult.Retry Then
                            ElseIf result = DialogResult.Cancel Then
                                IsCancel = True
                                Exit Do
                            Else
                                Exit Do
                            End If
                        Loop
                    Case DialogResult.No
                    Case Else
                        IsCancel = True
                End Select
            End Using
        End If

        If IsCancel = False Then
            Using frm As New OpenFileDialog()
                frm.Title = "ファイルを開く"
                frm.Filter = "給食プランナーファイル（*.mspf）|*.mspf"
                frm.FileName = ""
                frm.Multiselect = False
                If frm.ShowDialog() = DialogResult.OK Then
                    OpenFile(frm.FileName)

                End If
            End Using
        End If
    End Sub

    ''' <summary> ファイルを開く </summary>
    Public Sub OpenFile(FilePath As String)
        StartUp.FrmMain.Cursor = Cursors.WaitCursor
        StartUp.FrmMain.tsStatus_MainLabel.Text = "ファイルを開いています..."
        StartUp.FrmMain.StatusStrip1.Refresh()

        Dim FileName = Path.GetFileNameWithoutExtension(FilePath)
        Dim FilExt As String = Path.GetExtension(FilePath).ToUpper

        ' Initialize also clears FilePath_MSPF, so until the load succeeds no file counts as open.
        StartUp.MSP.Initialize()

        '作業用ディレクトリ作成
        CreateWorkDirectory()

        '作業フォルダへの解凍処理
        Call General_ZipArchive.Zip_ExtractToDirectoryByContents(FilePath, WorkDirPath)

        '文書情報の読み込み
        Dim DirPath = Path.Combine(WorkDirPath, SubDir_DOC)
        Dim FilePath_DOC = Path.Combine(DirPath, SubDir_DOC & ".xml")
        If File.Exists(FilePath_DOC) = True Then
            ' DOC is a property passed ByRef. VB copies the deserialized object back through the
            ' setter, so _DOC becomes the loaded instance.
            Call DeserializeXml(FilePath_DOC, DOC, DOC.GetType)
        End If

        ' VB treats Nothing as equal to "", so a null Version is rejected too.
        If DOC.Version = "" Then
            MessageBox.Show(My.Forms.FrmMain, "互換性のない不明なバージョンのファイルであるため読み込めませんでした。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            StartUp.FrmMain.Text = My.Application.Info.Title

            ' The rejected file is not kept. NewFile_Default starts from DOC's default facility
            ' values.
            NewFile_Default()
        Else
            '工程表情報の読み込み
            DirPath = Path.Combine(WorkDirPath, SubDir_KTH)
            StartUp.MSP.KTH.LoadFiles(DirPath)

            '動線図情報の読み込み
            DirPath = Path.Combine(WorkDirPath, SubDir_DSZ)
            StartUp.MSP.DSZ.LoadFiles(DirPath)
            ' Registers the loaded state as the first history entry of each mode.
            HST.AddHistory(SystemMode.DSZ)
            HST.AddHistory(SystemMode.KTH)


            FilePath_MSPF = FilePath
            StartUp.FrmMain.Text = My.Application.Info.Title & "    [" & FileName & "]"

            StartUp.FrmMain.SetUcTool_LabelItems()
            StartUp.FrmMain.SetUcTool_KuikiItems()
            StartUp.FrmMain.SetUcTool_DosenItems()

            StartUp.MSP.KTH.Layout.RefreshKouteihyou()
            StartUp.MSP.DSZ.Layout.RefreshDousenzu()

            StartUp.FrmMain.tbcMain.SelectedTab = Nothing
            StartUp.FrmMain.tbcMain.SelectedTab = StartUp.FrmMain.tbpBasicInformation

        End If

        StartUp.FrmMain.Cursor = Cursors.Default
        StartUp.FrmMain.tsStatus_MainLabel.Text = ""
        StartUp.FrmMain.tbcMain.Visible = True
        IsCheckFile = True
    End Sub

    ''' <summary>データのシリアライズ(Xml形式)</summary>
    Public Sub SerializeXml(FilePath As String, obj As Object, objType As Type)
        Dim ser As New System.Xml.Serialization.XmlSerializer(objType)
        Dim sw As New System.IO.StreamWriter(FilePath, False, New System.Text.UTF8Encoding(False))
        ser.Serialize(sw, obj)

        sw.Close()
    End Sub

    ''' <summary>データのデシリアライズ(Xml形式)</summary>
    Public Sub DeserializeXml(FilePath As String, ByRef obj As Object, objType As Type)
        Dim ser As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(objType)
        Dim sr As New System.IO.StreamReader(FilePath, New System.Text.UTF8Encoding(False))
        'XMLファイルから読み込み、逆シリアル化する
        obj = System.Convert.ChangeType(ser.Deserialize(sr), objType)
        'ファイルを閉じる
        sr.Close()
    End Sub

#End Region

#Region "プロパティ：ビュー"

    ''' <summary>
    ''' These names define the layout inside the working folder and the .mspf archive. SaveFile
    ''' writes and OpenFile reads DOC\DOC.xml, KTH and DSZ by them.
    ''' </summary>
    Public SubDir_SST As String = "SST"
    Public SubDir_ICF As String = "ICF"
    Public SubDir_DOC As String = "DOC"
    Public SubDir_KTH As String = "KTH"
    Public SubDir_DSZ As String = "DSZ"
    Public SubDir_ZMN As String = "ZMN"

    ''' <summary>
    ''' Not part of ArySubDir, so CreateWorkDirectory never creates it.
    ''' </summary>
    Public subDir_DS As String = "DS"

    ''' <summary>
    ''' Field initializers run in textual order, so the names above are already set and this array
    ''' is {"SST", "ICF", "DOC", "KTH", "DSZ", "ZMN"}.
    ''' </summary>
    Public ArySubDir As String() = {SubDir_SST, SubDir_ICF, SubDir_DOC,
                                    SubDir_KTH, SubDir_DSZ,
                                    SubDir_ZMN}

    ''' <summary>
    ''' Pass-through to the document control held by the Dousenzu controls.
    ''' </summary>
    Public Property ucDSZ_DOC As ucDousenzu_Document
        Get
            Return _DSZ.Controls.ucDOC
        End Get
        Set(value As ucDousenzu_Document)
            _DSZ.Controls.ucDOC = value
        End Set
    End Property

    Public Property ucKTH_DOC As ucKouteihyou_Document
        Get
            Return _KTH.Controls.ucDOC
        End Get
        Set(value As ucKouteihyou_Document)
            _KTH.Controls.ucDOC = value
        End Set
    End Property

    ''' <summary>
    ''' Writes each table in HT as &lt;TableName&gt;.xml in DirectoryPath. Hashtable keys are
    ''' ignored, so two tables with the same TableName write the same file and the later one wins.
    ''' </summary>
    Public Sub SaveDataSet(DirectoryPath As String, HT As Hashtable)
        Try
            Dim FilePath As String
            For Each DT As DataTable In HT.Values
                FilePath = Path.Combine(DirectoryPath, DT.TableName & ".xml")
                Call SaveDataTable(FilePath, DT)
            Next
        Catch ex As Exception
            ' A table that cannot be written stops the save and is passed on to the caller.
            Throw
        End Try

    End Sub

    Public Sub SaveDataTable(FilePath As String, DT As DataTable)
        ' The schema goes into the same file, so LoadDataTable can rebuild columns and types
        ' before reading rows.
        DT.WriteXml(FilePath, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Clears HT and adds one table per *.xml file in the top folder only, keyed by file name
    ''' without extension. A missing folder makes GetFiles throw.
    ''' </summary>
    Public Sub LoadDataSet(DirectoryPath As String, ByRef HT As Hashtable)
        HT.Clear()
        Dim FilePath As String
        Dim TableName As String
        Dim DT As DataTable
        For Each FilePath In Directory.GetFiles(DirectoryPath, "*.xml")
            TableName = Path.GetFileNameWithoutExtension(FilePath)
            DT = New DataTable(TableName)
            Call LoadDataTable(FilePath, DT)
            HT.Add(DT.TableName, DT)
        Next
    End Sub

    ''' <summary>
    ''' Reads the embedded schema, then the rows. An exception is absorbed, so the table keeps
    ''' whatever it had by then. LoadDataSet still adds it, possibly with no columns.
    ''' </summary>
    Public Sub LoadDataTable(FilePath As String, ByRef DT As DataTable)
        Try
            DT.ReadXmlSchema(FilePath)
            DT.ReadXml(FilePath)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Merge without a linkage object. Source columns absent from the target are simply dropped.
    ''' </summary>
    Public Sub UpdateDataTable(srcDT As DataTable, ByRef dstDT As DataTable, IsTableClear As Boolean, IsOverWrite As Boolean)
        Call UpdateDataTable(srcDT, dstDT, IsTableClear, IsOverWrite, Nothing)
    End Sub


    ''' <summary>
    ''' DataTableの結合と拡張機能
    ''' 結合先にない列があった場合連携機能を設定できる（キーの無い連携列など）
    ''' </summary>
    ''' <param name="srcDT">結合元のDataTable</param>
    ''' <param name="dstDT">結合先のDataTable</param>
    ''' <param name="IsTableClear">結合先のDataTable　
    ''' True:新規　False:追加</param>
    ''' <param name="IsOverWrite">上書き　True:上書き　False:新規の場合のみ追加</param>
    ''' <param name="IRF_Base">連携機能：MSP_Base型 （連携使用なければNothing）</param>
    Public Sub UpdateDataTable(srcDT As DataTable, ByRef dstDT As DataTable, IsTableClear As Boolean, IsOverWrite As Boolean, IRF_Base As MSP_Base)
        If IsNothing(srcDT) = True Then Exit Sub

        If IsTableClear = True Then
            dstDT.Rows.Clear()
        End If

        Dim IsNewRow As Boolean
        Dim DR As DataRow
        ' Sized to the key length. With no primary key this declares Key(-1), an empty array,
        ' which selects the always-new branch below.
        Dim Key(dstDT.PrimaryKey.Length - 1) As String
        For Each srcDR As DataRow In srcDT.Rows
            For var = 0 To dstDT.PrimaryKey.Length - 1
                If srcDR.Table.Columns.Contains(dstDT.PrimaryKey(var).ColumnName) = True Then
                    Key(var) = srcDR(dstDT.PrimaryKey(var).ColumnName).ToString
                Else
                    Key(var) = "FIX_" & General.GetID
                End If
            Next

            If Key.Length > 0 Then
                If dstDT.Rows.Contains(Key) = True Then
                    DR = dstDT.Rows.Find(Key)
                    IsNewRow = False
                Else
                    DR = dstDT.NewRow
                    IsNewRow = True
                    For varNum = 0 To dstDT.PrimaryKey.Count - 1
                        DR(dstDT.PrimaryKey(varNum).ColumnName) = Key(varNum)
                    Next
                End If
            Else
                DR = dstDT.NewRow
                IsNewRow = True
            End If

            Call UpdateDataRow(srcDR, DR, IsNewRow, IsOverWrite, IRF_Base)

            ' Rows created here are still detached and give -1. Rows found by key are already in
            ' the table and are not added twice.
            If dstDT.Rows.IndexOf(DR) = -1 Then
                dstDT.Rows.Add(DR)
            End If
        Next

    End Sub

    ''' <summary>
    ''' DataRowの結合と拡張機能
    ''' 結合先にない列があった場合連携機能を設定できる（キーの無い連携列など）
    ''' </summary>
    ''' <param name="srcDR"></param>
    ''' <param name="dstDR"></param>
    ''' <param name="IsNewRow"></param>
    ''' <param name="IsOverWrite"></param>
    ''' <param name="MSP_Base"></param>
    Public Sub UpdateDataRow(srcDR As DataRow, ByRef dstDR As DataRow, IsNewRow As Boolean, IsOverWrite As Boolean, MSP_Base As MSP_Base)
        Dim srcColumnName As String
        For var = 0 To srcDR.Table.Columns.Count - 1
            srcColumnName = srcDR.Table.Columns(var).ColumnName

            '結合先の情報に存在する場合の処理
            If dstDR.Table.Columns.Contains(srcColumnName) = True Then
                ' AndAlso binds tighter than OrElse, so this reads IsNewRow OrElse (IsOverWrite
                ' AndAlso differs). The test compares the stored value with a string, so a
                ' non-string value such as a boxed Int32 never equals it and is rewritten whenever
                ' overwriting.
                If IsNewRow = True OrElse IsOverWrite = True AndAlso dstDR(srcColumnName).Equals(srcDR(srcColumnName).ToString) = False Then

                    ' Matches on the CLR type name, so an Int32 or Decimal column takes the
                    ' numeric branch.
                    Select Case dstDR.Table.Columns(srcColumnName).DataType.Name
                        Case "Decimal", "Long", "Integer", "Short", "Int64", "Int32", "Int16", "Double", "Single"
                            If IsDBNull(srcDR(srcColumnName)) = True Then
                                dstDR(srcColumnName) = 0
                            Else
                                dstDR(srcColumnName) = Val(srcDR(srcColumnName))
                            End If
                        Case Else
                            dstDR(srcColumnName) = srcDR(srcColumnName)
                    End Select
                End If
            Else
                If IsNothing(MSP_Base) = False Then
                    MSP_Base.FixDataRow(srcDR, srcColumnName, dstDR)
                End If
            End If
        Next
    End Sub
#End Region

#Region "設定情報の引継ぎ"
    ''' <summary>
    ''' Imports settings from another installation after confirmation. The chosen executable's SET
    ''' subfolders are walked, and files with each folder's extension are copied into the per-user
    ''' tree. INI skips LNG.ini and SEC.ini, AIF and LEG are copied per child folder, and CMD, DPS,
    ''' JHT, LIB, TMP and unknown folders are ignored. If at least one file was copied the
    ''' application restarts, otherwise a message explains that nothing was found.
    ''' </summary>
    Public Sub Import_InheritSettings()
        Dim IsSuccessed As Boolean = False
        If MessageBox.Show(My.Forms.FrmMain, "設定情報の引継ぎにはアプリケーションの再起動が必要になります。" & vbCrLf & "続行しますか？", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Exit Sub
        End If

        Using FileDiarog As New OpenFileDialog
            FileDiarog.Title = "設定引継ぎ元の実行ファイルを選択してください"
            FileDiarog.Filter = "iPlanner 実行ファイル（iPlanner.exe）|iPlanner.exe"
            FileDiarog.InitialDirectory = My.Application.Info.DirectoryPath

            If FileDiarog.ShowDialog = DialogResult.OK Then
                Dim dirPath_SrcApp As String = Path.GetDirectoryName(FileDiarog.FileName)

                ' Choosing the running application's own folder is refused, so its files are never
                ' copied onto themselves.
                If dirPath_SrcApp.Equals(My.Application.Info.DirectoryPath) = True Then
                    MessageBox.Show(My.Forms.FrmMain, "実行中のアプリケーションを引継ぎ元にすることはできません。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Dim DirPath As String = Path.Combine(dirPath_SrcApp, "SET")
                ' The settings go to the per-user copy that INI and CNF are read from, the folder
                ' above WorkDirectory (its SET folder).
                Dim dirPath_TgtApp As String = Path.Combine(WorkDirectory, "..")

                If Directory.Exists(DirPath) = True Then
                    Dim SubDirPathAry() As String = Directory.GetDirectories(DirPath)
                    Dim DirPath_SRC As String
                    Dim AryExclusionName() As String = {}

                    For Each SubDirPath In SubDirPathAry
                        ' Folder names are upper-cased, so "brd" and "BRD" take the same branch.
                        Select Case Path.GetFileName(SubDirPath).ToUpper
                            Case "AIF"
                                AryExclusionName = {}
                                For Each SubSubDirPath In Directory.GetDirectories(SubDirPath)
                                    ' This strips the old application folder and its separator,
                                    ' e.g. "...\old\SET\AIF\X" becomes "SET\AIF\X", and rebuilds
                                    ' the path under the per-user folder.
                                    Dim SubDirName = SubSubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                    DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                    If InheritSettings_Copy(SubSubDirPath, DirPath_SRC, "ant", AryExclusionName) = True Then
                                        IsSuccessed = True
                                    End If
                                Next
                            Case "BRD"
                                AryExclusionName = {}
                                ' With the source at D:\Old, D:\Old\SET\BRD becomes "SET\BRD".
                                ' Combined with dirPath_TgtApp, which is "<WorkDirectory>\..", it
                                ' resolves to the per-user SET\BRD folder.
                                Dim SubDirName = SubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                If InheritSettings_Copy(SubDirPath, DirPath_SRC, "brd", AryExclusionName) = True Then
                                    IsSuccessed = True
                                End If
                            Case "FRQ"
                                AryExclusionName = {}
                                Dim SubDirName = SubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                If InheritSettings_Copy(SubDirPath, DirPath_SRC, "frq", AryExclusionName) = True Then
                                    IsSuccessed = True
                                End If
                            Case "INI"
                                ' Stored upper-case because InheritSettings_Copy compares
                                ' upper-cased file names against this list.
                                AryExclusionName = {"LNG.ini".ToUpper, "SEC.ini".ToUpper}
                                Dim SubDirName = SubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                If InheritSettings_Copy(SubDirPath, DirPath_SRC, "ini", AryExclusionName) = True Then
                                    IsSuccessed = True
                                End If
                            Case "LEG"
                                AryExclusionName = {}
                                Dim SubDirectorySubPath = Directory.GetDirectories(SubDirPath)
                                Dim SubDirName As String
                                For Each subsubdirpath In SubDirectorySubPath
                                    SubDirName = subsubdirpath.Substring(dirPath_SrcApp.Length + 1)
                                    DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                    If InheritSettings_Copy(subsubdirpath, DirPath_SRC, "LEG", AryExclusionName) = True Then
                                        IsSuccessed = True
                                    End If
                                Next
                            Case "MBD"
                                AryExclusionName = {}
                                Dim SubDirName = SubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                If InheritSettings_Copy(SubDirPath, DirPath_SRC, "mbd", AryExclusionName) = True Then
                                    IsSuccessed = True
                                End If
                            Case "MDL"
                                AryExclusionName = {}
                                Dim SubDirName = SubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                If InheritSettings_Copy(SubDirPath, DirPath_SRC, "mdl", AryExclusionName) = True Then
                                    IsSuccessed = True
                                End If
                            Case "MCAD"
                                AryExclusionName = {}
                                Dim SubDirName = SubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                If InheritSettings_Copy(SubDirPath, DirPath_SRC, "mcad", AryExclusionName) = True Then
                                    IsSuccessed = True
                                End If
                            Case "MCPD"
                                AryExclusionName = {}
                                Dim SubDirName = SubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                If InheritSettings_Copy(SubDirPath, DirPath_SRC, "mcpd", AryExclusionName) = True Then
                                    IsSuccessed = True
                                End If
                            Case "MTR"
                                AryExclusionName = {}
                                Dim SubDirName = SubDirPath.Substring(dirPath_SrcApp.Length + 1)
                                DirPath_SRC = Path.Combine(dirPath_TgtApp, SubDirName)
                                If InheritSettings_Copy(SubDirPath, DirPath_SRC, "mtr", AryExclusionName) = True Then
                                    IsSuccessed = True
                                End If
                            Case "CMD", "DPS", "JHT", "LIB", "TMP"
                            Case Else
                        End Select
                    Next
                End If

                If IsSuccessed = True Then
                    MessageBox.Show(My.Forms.FrmMain, "設定情報を引き継ぎました。" & vbCrLf & "アプリケーションを再起動します。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    IsForcedTermination = True
                    ' IsForcedTermination is raised first, so the shutdown triggered by Restart is
                    ' recognisable.
                    Application.Restart()
                Else
                    MessageBox.Show(My.Forms.FrmMain, "引継ぎ可能な設定情報が見つかりませんでした。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(My.Forms.FrmMain, "設定情報の引継ぎをキャンセルしました。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Copies the files in srcDir's top level that match "*.&lt;tgtExt&gt;" and are not excluded,
    ''' with overwrite. The target folder is created only when a file qualifies. A file that fails
    ''' to copy is passed over, and True is returned when at least one copy succeeded.
    ''' </summary>
    Private Function InheritSettings_Copy(srcDir As String, tgtDir As String, tgtExt As String, AryExclusionNames() As String) As Boolean
        Dim IsSuccessed As Boolean = False
        For Each SrcFilePath In Directory.GetFiles(srcDir, "*." & tgtExt)
            Dim FileName As String = Path.GetFileName(SrcFilePath)
            ' Array.IndexOf is case-sensitive, so the upper-cased name must match an upper-cased
            ' entry exactly.
            If Array.IndexOf(AryExclusionNames, FileName.ToUpper) = -1 Then
                If Directory.Exists(tgtDir) = False Then
                    Directory.CreateDirectory(tgtDir)
                End If
                Dim RestorePath As String = Path.Combine(tgtDir, FileName)
                Try
                    File.Copy(SrcFilePath, RestorePath, True)
                    IsSuccessed = True
                Catch ex As Exception

                End Try
            End If
        Next
        Return IsSuccessed
    End Function
#End Region

#Region "設定定型化のためのインポートエクスポート"
    Public Sub Import_DefineFile()

    End Sub

    ''' <summary>
    ''' Recursively finds files whose path contains an "\IVD\" segment and copies each to the same
    ''' relative spot under "SET\". C:\x\IVD\INI\a.ini goes to "SET\INI\a.ini", a relative path
    ''' resolved against the process's current directory. Files outside such a segment are skipped.
    ''' </summary>
    Public Sub Import_DefineFile_CopyTo(DirPath As String)
        For Each DirectoryPath In Directory.GetDirectories(DirPath)
            Call Import_DefineFile_CopyTo(DirectoryPath)
        Next

        Dim Path_SRC As String
        Dim Path_TGT As String
        Dim Dir_TGT As String
        For Each FilePath In Directory.GetFiles(DirPath, "*.*")
            If FilePath.LastIndexOf("\IVD\") <> -1 Then
                Path_SRC = FilePath

                ' Cutting at the last "\IVD\" keeps only what follows that segment, so one
                ' replacement gives the relative target.
                Path_TGT = Path_SRC.Substring(Path_SRC.LastIndexOf("\IVD\")).Replace("\IVD\", "SET\")
                Dir_TGT = Path.GetDirectoryName(Path_TGT)
                If Directory.Exists(Dir_TGT) = False Then
                    Directory.CreateDirectory(Dir_TGT)
                End If

                File.Copy(Path_SRC, Path_TGT, True)
            End If
        Next
    End Sub

    Public Sub Export_DefineFile()


    End Sub

    Public Sub Export_DefineModel_CSV()


    End Sub
#End Region

    ''' <summary>
    ''' データファイルを保存が必要かチェック
    ''' </summary>
    ''' <returns></returns>
    Public Function IsNeedSaveMessage() As Boolean
        Dim result As Boolean = False
        If IsCheckFile = True Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Starts another instance of this executable with the file path as its argument. The path is
    ''' wrapped in quotes so a path with spaces, such as C:\My Plans\a.mspf, arrives as one
    ''' argument.
    ''' </summary>
    Public Sub RunApp(FilePath As String)
        Dim CMD As String = """" & FilePath & """"
        Process.Start(Application.ExecutablePath, CMD)
    End Sub
End Class
