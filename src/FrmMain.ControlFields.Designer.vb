Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents tsStatus_MainLabel As ToolStripStatusLabel
    Friend WithEvents tbcMain As TabControl
    Friend WithEvents tbpKouteihytou As TabPage
    Friend WithEvents tbpDousenzu As TabPage
    Friend WithEvents pnlKTH_Document As Panel
    Friend WithEvents Splitter1 As Splitter
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsmFile_New As ToolStripMenuItem
    Friend WithEvents tsmFile_Open As ToolStripMenuItem
    Friend WithEvents tsmFile_Save As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents tsmFile_End As ToolStripMenuItem
    Friend WithEvents 編集ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 表示VToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ヘルプToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuLicenseInfo As ToolStripMenuItem
    Friend WithEvents mnuUndo As ToolStripMenuItem
    Friend WithEvents mnuRedo As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents 切り取りToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents コピーToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 貼り付けToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 削除ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents すべて選択ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuVersionInfo As ToolStripMenuItem
    Friend WithEvents pnlDSZ_Document As Panel
    Friend WithEvents Splitter2 As Splitter
    Friend WithEvents pnlToolMenu As Panel
    Friend WithEvents Panel26 As Panel
    Friend WithEvents UcToolItem5 As ucToolItem
    Friend WithEvents ucTool_SetDousen As ucToolItem
    Friend WithEvents ucTool_LayoutShapes As ucToolItem
    Friend WithEvents ucTool_SetBase As ucToolItem
    Friend WithEvents ucTool_SetFloorImage As ucToolItem
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Panel14 As Panel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tsbDSZ_Pointer As ToolStripButton
    Friend WithEvents tsbDSZ_Move As ToolStripButton
    Friend WithEvents tsbDSZ_ZoomIn As ToolStripButton
    Friend WithEvents tsbDSZ_ZoomOut As ToolStripButton
    Friend WithEvents ucToolContents_OpenFloorImage As ucToolContents_OpenFloorImage
    Friend WithEvents ucTool_SetBaseX As ucToolItem
    Friend WithEvents ucTool_SetBaseY As ucToolItem
    Friend WithEvents ucTool_EditDousenDefine As ucToolItem
    Friend WithEvents ucToolContents_ImageButton As ucToolContents_ImageButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As ToolStripLabel

End Class
