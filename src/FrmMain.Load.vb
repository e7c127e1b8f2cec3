' Initialises the main form on load by creating the planner, docking its two document controls
' into their panels with their system modes, and setting owner-drawn tabs and tools. It then loads
' the configuration and menu history, marks loading complete and hides the tab control.
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        '① ソフトウェアの初期化
        StartUp.FrmMain = Me

        ' The planner must be created first, because both document controls below are taken from
        ' its KTH and DSZ parts.
        MSP = New MealServicePlanner
        ucKTH_DOC = MSP.KTH.Controls.ucDOC
        ucKTH_DOC.CurrentSystemMode = MealServicePlanner.SystemMode.KTH
        ucKTH_DOC.Parent = pnlKTH_Document
        ucKTH_DOC.Dock = DockStyle.Fill

        ucDSZ_DOC = MSP.DSZ.Controls.ucDOC
        ucDSZ_DOC.CurrentSystemMode = MealServicePlanner.SystemMode.DSZ
        ucDSZ_DOC.Parent = pnlDSZ_Document
        ucDSZ_DOC.Dock = DockStyle.Fill

        'tbcMainのドローモードを設定
        tbcMain.DrawMode = TabDrawMode.OwnerDrawFixed


        'ツールを設定
        SetUcTools()


        '設定ファイルを読み込む
        MSP.CNF = MSP.CNF.Load
        MSP.CNF.SetFile(MSP.ConfigDirectory)
        ' The menu check mirrors the configuration value, so it must follow the load above.
        tsmView_JapaneseDate.Checked = MSP.CNF.IsJapaneseDate

        '献立ファイルを読み込む
        MSP.KHS.LoadFile(MSP.KondateHistoryDirectory)

        IsLoadComplete = True

        tbcMain.Visible = False

    End Sub

End Class
