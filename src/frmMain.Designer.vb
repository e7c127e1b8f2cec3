Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FrmMain))
        StatusStrip1 = New StatusStrip()
        tsStatus_MainLabel = New ToolStripStatusLabel()
        tsslMousePointInfo = New ToolStripStatusLabel()
        tbcMain = New TabControl()
        tbpBasicInformation = New TabPage()
        UcBasicInformation = New UcBasicInformation()
        tbpKouteihytou = New TabPage()
        pnlKTH_Document = New Panel()
        Panel1 = New Panel()
        ToolStrip2 = New ToolStrip()
        tsbKTH_Pointer = New ToolStripButton()
        tsbKTH_Move = New ToolStripButton()
        tsbKTH_ZoomIn = New ToolStripButton()
        tsbKTH_ZoomOut = New ToolStripButton()
        tsbDSZ_AutoFit = New ToolStripButton()
        ToolStripSeparator3 = New ToolStripSeparator()
        ToolStripLabel4 = New ToolStripLabel()
        ToolStripTextBox1 = New ToolStripTextBox()
        ToolStripLabel5 = New ToolStripLabel()
        ToolStripTextBox2 = New ToolStripTextBox()
        ToolStripLabel6 = New ToolStripLabel()
        ToolStripTextBox3 = New ToolStripTextBox()
        ToolStripSeparator4 = New ToolStripSeparator()
        Splitter1 = New Splitter()
        Panel2 = New Panel()
        UcToolPrintKouteihyou = New ucToolItem()
        UcTool_EditKuikiDefine = New ucToolItem()
        UcTool_CreateKuiki = New ucToolItem()
        ucTool_EditLabelDefine = New ucToolItem()
        UcTool_CreateLabel = New ucToolItem()
        ucToolContents_KouteiItem = New ucToolContents_KouteiItem()
        UcTool_CreateKoutei = New ucToolItem()
        ucToolContents_HinagataInfo = New ucToolContents_HinagataInfo()
        UcTool_HinagataInfo = New ucToolItem()
        tbpDousenzu = New TabPage()
        pnlDSZ_Document = New Panel()
        Panel26 = New Panel()
        ToolStrip1 = New ToolStrip()
        tsbDSZ_Pointer = New ToolStripButton()
        tsbDSZ_Move = New ToolStripButton()
        tsbDSZ_ZoomIn = New ToolStripButton()
        tsbDSZ_ZoomOut = New ToolStripButton()
        tsbAutoFit_DSZ = New ToolStripButton()
        ToolStripSeparator1 = New ToolStripSeparator()
        ToolStripLabel1 = New ToolStripLabel()
        tstb_X = New ToolStripTextBox()
        ToolStripLabel2 = New ToolStripLabel()
        tstb_Y = New ToolStripTextBox()
        ToolStripLabel3 = New ToolStripLabel()
        tstb_R = New ToolStripTextBox()
        ToolStripSeparator2 = New ToolStripSeparator()
        Splitter2 = New Splitter()
        pnlToolMenu = New Panel()
        UcToolItem5 = New ucToolItem()
        ucTool_EditDousenDefine = New ucToolItem()
        ucTool_SetDousen = New ucToolItem()
        ucToolContents_ImageButton = New ucToolContents_ImageButton()
        ucTool_LayoutShapes = New ucToolItem()
        ucTool_SetBaseX = New ucToolItem()
        ucTool_SetBaseY = New ucToolItem()
        ucTool_SetBase = New ucToolItem()
        ucToolContents_OpenFloorImage = New ucToolContents_OpenFloorImage()
        ucTool_SetFloorImage = New ucToolItem()
        ImageList1 = New ImageList(components)
        MenuStrip1 = New MenuStrip()
        tsmFile = New ToolStripMenuItem()
        tsmFile_New = New ToolStripMenuItem()
        tsmFile_Open = New ToolStripMenuItem()
        ToolStripMenuItem1 = New ToolStripSeparator()
        tsmFile_Save = New ToolStripMenuItem()
        tsmFile_SaveAs = New ToolStripMenuItem()
        ToolStripMenuItem4 = New ToolStripSeparator()
        tsmFile_Print = New ToolStripMenuItem()
        ToolStripMenuItem5 = New ToolStripSeparator()
        tsmFile_End = New ToolStripMenuItem()
        tsmEdit = New ToolStripMenuItem()
        mnuUndo = New ToolStripMenuItem()
        mnuRedo = New ToolStripMenuItem()
        ToolStripMenuItem2 = New ToolStripSeparator()
        切り取りToolStripMenuItem = New ToolStripMenuItem()
        コピーToolStripMenuItem = New ToolStripMenuItem()
        貼り付けToolStripMenuItem = New ToolStripMenuItem()
        削除ToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem3 = New ToolStripSeparator()
        すべて選択ToolStripMenuItem = New ToolStripMenuItem()
        tsmView = New ToolStripMenuItem()
        tsmView_JapaneseDate = New ToolStripMenuItem()
        tsmHelp = New ToolStripMenuItem()
        mnuLicenseInfo = New ToolStripMenuItem()
        mnuVersionInfo = New ToolStripMenuItem()
        Panel14 = New Panel()
        StatusStrip1.SuspendLayout()
        tbcMain.SuspendLayout()
        tbpBasicInformation.SuspendLayout()
        tbpKouteihytou.SuspendLayout()
        Panel1.SuspendLayout()
        ToolStrip2.SuspendLayout()
        Panel2.SuspendLayout()
        tbpDousenzu.SuspendLayout()
        Panel26.SuspendLayout()
        ToolStrip1.SuspendLayout()
        pnlToolMenu.SuspendLayout()
        MenuStrip1.SuspendLayout()
        Panel14.SuspendLayout()
        SuspendLayout()
        ' 
        ' StatusStrip1
        ' 
        StatusStrip1.Font = New Font("Yu Gothic UI", 18F)
        StatusStrip1.ImageScalingSize = New Size(32, 32)
        StatusStrip1.Items.AddRange(New ToolStripItem() {tsStatus_MainLabel, tsslMousePointInfo})
        StatusStrip1.Location = New Point(0, 1081)
        StatusStrip1.Name = "StatusStrip1"
        StatusStrip1.Padding = New Padding(3, 0, 16, 0)
        StatusStrip1.Size = New Size(1894, 42)
        StatusStrip1.TabIndex = 1
        StatusStrip1.Text = "StatusStrip1"
        ' 
        ' tsStatus_MainLabel
        ' 
        tsStatus_MainLabel.Font = New Font("Yu Gothic UI", 9F)
        tsStatus_MainLabel.Name = "tsStatus_MainLabel"
        tsStatus_MainLabel.Size = New Size(1675, 32)
        tsStatus_MainLabel.Spring = True
        tsStatus_MainLabel.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' tsslMousePointInfo
        ' 
        tsslMousePointInfo.AutoSize = False
        tsslMousePointInfo.Font = New Font("Yu Gothic UI", 9F)
        tsslMousePointInfo.Name = "tsslMousePointInfo"
        tsslMousePointInfo.Size = New Size(200, 32)
        ' 
        ' tbcMain
        ' 
        tbcMain.Alignment = TabAlignment.Left
        tbcMain.Controls.Add(tbpBasicInformation)
        tbcMain.Controls.Add(tbpKouteihytou)
        tbcMain.Controls.Add(tbpDousenzu)
        tbcMain.Dock = DockStyle.Fill
        tbcMain.ImageList = ImageList1
        tbcMain.Location = New Point(6, 9)
        tbcMain.Margin = New Padding(4, 3, 4, 3)
        tbcMain.Multiline = True
        tbcMain.Name = "tbcMain"
        tbcMain.Padding = New Point(32, 12)
        tbcMain.SelectedIndex = 0
        tbcMain.Size = New Size(1882, 1021)
        tbcMain.TabIndex = 5
        ' 
        ' tbpBasicInformation
        ' 
        tbpBasicInformation.BackColor = SystemColors.ControlLight
        tbpBasicInformation.Controls.Add(UcBasicInformation)
        tbpBasicInformation.ImageKey = "基本情報"
        tbpBasicInformation.Location = New Point(61, 4)
        tbpBasicInformation.Name = "tbpBasicInformation"
        tbpBasicInformation.Size = New Size(1817, 1013)
        tbpBasicInformation.TabIndex = 2
        tbpBasicInformation.Text = "基本情報"
        ' 
        ' UcBasicInformation
        ' 
        UcBasicInformation.AutoScroll = True
        UcBasicInformation.BackColor = SystemColors.ControlLight
        UcBasicInformation.Dock = DockStyle.Fill
        UcBasicInformation.Location = New Point(0, 0)
        UcBasicInformation.Name = "UcBasicInformation"
        UcBasicInformation.Size = New Size(1817, 1013)
        UcBasicInformation.TabIndex = 0
        ' 
        ' tbpKouteihytou
        ' 
        tbpKouteihytou.BackColor = SystemColors.ControlLight
        tbpKouteihytou.Controls.Add(pnlKTH_Document)
        tbpKouteihytou.Controls.Add(Panel1)
        tbpKouteihytou.Controls.Add(Splitter1)
        tbpKouteihytou.Controls.Add(Panel2)
        tbpKouteihytou.ImageKey = "工程表"
        tbpKouteihytou.Location = New Point(61, 4)
        tbpKouteihytou.Margin = New Padding(4, 3, 4, 3)
        tbpKouteihytou.Name = "tbpKouteihytou"
        tbpKouteihytou.Padding = New Padding(6, 9, 6, 9)
        tbpKouteihytou.Size = New Size(1817, 1013)
        tbpKouteihytou.TabIndex = 0
        tbpKouteihytou.Text = "工程表"
        ' 
        ' pnlKTH_Document
        ' 
        pnlKTH_Document.Dock = DockStyle.Fill
        pnlKTH_Document.Location = New Point(372, 69)
        pnlKTH_Document.Margin = New Padding(4, 3, 4, 3)
        pnlKTH_Document.Name = "pnlKTH_Document"
        pnlKTH_Document.Size = New Size(1439, 935)
        pnlKTH_Document.TabIndex = 8
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(ToolStrip2)
        Panel1.Dock = DockStyle.Top
        Panel1.Location = New Point(372, 9)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(1439, 60)
        Panel1.TabIndex = 5
        ' 
        ' ToolStrip2
        ' 
        ToolStrip2.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip2.ImageScalingSize = New Size(32, 32)
        ToolStrip2.Items.AddRange(New ToolStripItem() {tsbKTH_Pointer, tsbKTH_Move, tsbKTH_ZoomIn, tsbKTH_ZoomOut, tsbDSZ_AutoFit, ToolStripSeparator3, ToolStripLabel4, ToolStripTextBox1, ToolStripLabel5, ToolStripTextBox2, ToolStripLabel6, ToolStripTextBox3, ToolStripSeparator4})
        ToolStrip2.Location = New Point(0, 0)
        ToolStrip2.Name = "ToolStrip2"
        ToolStrip2.Padding = New Padding(0, 0, 4, 0)
        ToolStrip2.Size = New Size(1439, 54)
        ToolStrip2.TabIndex = 1
        ToolStrip2.Text = "ToolStrip2"
        ' 
        ' tsbKTH_Pointer
        ' 
        tsbKTH_Pointer.AutoSize = False
        tsbKTH_Pointer.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbKTH_Pointer.Image = CType(resources.GetObject("tsbKTH_Pointer.Image"), Image)
        tsbKTH_Pointer.ImageTransparentColor = Color.Magenta
        tsbKTH_Pointer.Name = "tsbKTH_Pointer"
        tsbKTH_Pointer.Size = New Size(64, 48)
        tsbKTH_Pointer.Text = "ポインター"
        ' 
        ' tsbKTH_Move
        ' 
        tsbKTH_Move.AutoSize = False
        tsbKTH_Move.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbKTH_Move.Image = CType(resources.GetObject("tsbKTH_Move.Image"), Image)
        tsbKTH_Move.ImageTransparentColor = Color.Magenta
        tsbKTH_Move.Name = "tsbKTH_Move"
        tsbKTH_Move.Size = New Size(64, 48)
        tsbKTH_Move.Text = "移動"
        ' 
        ' tsbKTH_ZoomIn
        ' 
        tsbKTH_ZoomIn.AutoSize = False
        tsbKTH_ZoomIn.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbKTH_ZoomIn.Image = CType(resources.GetObject("tsbKTH_ZoomIn.Image"), Image)
        tsbKTH_ZoomIn.ImageTransparentColor = Color.Magenta
        tsbKTH_ZoomIn.Name = "tsbKTH_ZoomIn"
        tsbKTH_ZoomIn.Size = New Size(64, 48)
        tsbKTH_ZoomIn.Text = "ズームイン"
        ' 
        ' tsbKTH_ZoomOut
        ' 
        tsbKTH_ZoomOut.AutoSize = False
        tsbKTH_ZoomOut.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbKTH_ZoomOut.Image = CType(resources.GetObject("tsbKTH_ZoomOut.Image"), Image)
        tsbKTH_ZoomOut.ImageTransparentColor = Color.Magenta
        tsbKTH_ZoomOut.Name = "tsbKTH_ZoomOut"
        tsbKTH_ZoomOut.Size = New Size(64, 48)
        tsbKTH_ZoomOut.Text = "ズームアウト"
        ' 
        ' tsbDSZ_AutoFit
        ' 
        tsbDSZ_AutoFit.AutoSize = False
        tsbDSZ_AutoFit.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbDSZ_AutoFit.Image = CType(resources.GetObject("tsbDSZ_AutoFit.Image"), Image)
        tsbDSZ_AutoFit.ImageTransparentColor = Color.Teal
        tsbDSZ_AutoFit.Name = "tsbDSZ_AutoFit"
        tsbDSZ_AutoFit.Size = New Size(64, 48)
        tsbDSZ_AutoFit.Text = "オートフィット"
        ' 
        ' ToolStripSeparator3
        ' 
        ToolStripSeparator3.Name = "ToolStripSeparator3"
        ToolStripSeparator3.Size = New Size(6, 54)
        ' 
        ' ToolStripLabel4
        ' 
        ToolStripLabel4.AutoSize = False
        ToolStripLabel4.Name = "ToolStripLabel4"
        ToolStripLabel4.Size = New Size(48, 48)
        ToolStripLabel4.Text = "X"
        ToolStripLabel4.Visible = False
        ' 
        ' ToolStripTextBox1
        ' 
        ToolStripTextBox1.Name = "ToolStripTextBox1"
        ToolStripTextBox1.Size = New Size(102, 54)
        ToolStripTextBox1.Visible = False
        ' 
        ' ToolStripLabel5
        ' 
        ToolStripLabel5.AutoSize = False
        ToolStripLabel5.Name = "ToolStripLabel5"
        ToolStripLabel5.Size = New Size(48, 48)
        ToolStripLabel5.Text = "Y"
        ToolStripLabel5.Visible = False
        ' 
        ' ToolStripTextBox2
        ' 
        ToolStripTextBox2.Name = "ToolStripTextBox2"
        ToolStripTextBox2.Size = New Size(102, 54)
        ToolStripTextBox2.Visible = False
        ' 
        ' ToolStripLabel6
        ' 
        ToolStripLabel6.AutoSize = False
        ToolStripLabel6.Name = "ToolStripLabel6"
        ToolStripLabel6.Size = New Size(72, 48)
        ToolStripLabel6.Text = "回転"
        ToolStripLabel6.Visible = False
        ' 
        ' ToolStripTextBox3
        ' 
        ToolStripTextBox3.Name = "ToolStripTextBox3"
        ToolStripTextBox3.Size = New Size(102, 54)
        ToolStripTextBox3.Visible = False
        ' 
        ' ToolStripSeparator4
        ' 
        ToolStripSeparator4.Name = "ToolStripSeparator4"
        ToolStripSeparator4.Size = New Size(6, 54)
        ToolStripSeparator4.Visible = False
        ' 
        ' Splitter1
        ' 
        Splitter1.Location = New Point(366, 9)
        Splitter1.Margin = New Padding(4, 3, 4, 3)
        Splitter1.Name = "Splitter1"
        Splitter1.Size = New Size(6, 995)
        Splitter1.TabIndex = 7
        Splitter1.TabStop = False
        ' 
        ' Panel2
        ' 
        Panel2.AutoScroll = True
        Panel2.Controls.Add(UcToolPrintKouteihyou)
        Panel2.Controls.Add(UcTool_EditKuikiDefine)
        Panel2.Controls.Add(UcTool_CreateKuiki)
        Panel2.Controls.Add(ucTool_EditLabelDefine)
        Panel2.Controls.Add(UcTool_CreateLabel)
        Panel2.Controls.Add(ucToolContents_KouteiItem)
        Panel2.Controls.Add(UcTool_CreateKoutei)
        Panel2.Controls.Add(ucToolContents_HinagataInfo)
        Panel2.Controls.Add(UcTool_HinagataInfo)
        Panel2.Dock = DockStyle.Left
        Panel2.Location = New Point(6, 9)
        Panel2.Margin = New Padding(4, 3, 4, 3)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(360, 995)
        Panel2.TabIndex = 6
        ' 
        ' UcToolPrintKouteihyou
        ' 
        UcToolPrintKouteihyou.BackColor = SystemColors.Control
        UcToolPrintKouteihyou.ContractHeight = 44
        UcToolPrintKouteihyou.ContractImage = CType(resources.GetObject("UcToolPrintKouteihyou.ContractImage"), Image)
        UcToolPrintKouteihyou.Dock = DockStyle.Top
        UcToolPrintKouteihyou.Expand = False
        UcToolPrintKouteihyou.ExpandHeight = 44
        UcToolPrintKouteihyou.ExpandImage = CType(resources.GetObject("UcToolPrintKouteihyou.ExpandImage"), Image)
        UcToolPrintKouteihyou.Font = New Font("Meiryo UI", 9F)
        UcToolPrintKouteihyou.Image = CType(resources.GetObject("UcToolPrintKouteihyou.Image"), Image)
        UcToolPrintKouteihyou.ImageText = Nothing
        UcToolPrintKouteihyou.Level = 0
        UcToolPrintKouteihyou.Location = New Point(0, 446)
        UcToolPrintKouteihyou.Margin = New Padding(0)
        UcToolPrintKouteihyou.MaxExpandImageWidth = 32
        UcToolPrintKouteihyou.MaxImageSize = New Size(32, 32)
        UcToolPrintKouteihyou.MenuItem = Nothing
        UcToolPrintKouteihyou.Name = "UcToolPrintKouteihyou"
        UcToolPrintKouteihyou.Padding = New Padding(6, 9, 6, 9)
        UcToolPrintKouteihyou.Size = New Size(360, 53)
        UcToolPrintKouteihyou.TabIndex = 16
        UcToolPrintKouteihyou.Title = "工程表印刷"
        UcToolPrintKouteihyou.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        UcToolPrintKouteihyou.Visible = False
        ' 
        ' UcTool_EditKuikiDefine
        ' 
        UcTool_EditKuikiDefine.BackColor = SystemColors.Control
        UcTool_EditKuikiDefine.ContractHeight = 44
        UcTool_EditKuikiDefine.ContractImage = Nothing
        UcTool_EditKuikiDefine.Dock = DockStyle.Top
        UcTool_EditKuikiDefine.Expand = False
        UcTool_EditKuikiDefine.ExpandHeight = 44
        UcTool_EditKuikiDefine.ExpandImage = Nothing
        UcTool_EditKuikiDefine.Font = New Font("Meiryo UI", 9F)
        UcTool_EditKuikiDefine.Image = CType(resources.GetObject("UcTool_EditKuikiDefine.Image"), Image)
        UcTool_EditKuikiDefine.ImageText = Nothing
        UcTool_EditKuikiDefine.Level = 0
        UcTool_EditKuikiDefine.Location = New Point(0, 393)
        UcTool_EditKuikiDefine.Margin = New Padding(0)
        UcTool_EditKuikiDefine.MaxExpandImageWidth = 32
        UcTool_EditKuikiDefine.MaxImageSize = New Size(32, 32)
        UcTool_EditKuikiDefine.MenuItem = Nothing
        UcTool_EditKuikiDefine.Name = "UcTool_EditKuikiDefine"
        UcTool_EditKuikiDefine.Padding = New Padding(6, 9, 6, 9)
        UcTool_EditKuikiDefine.Size = New Size(360, 53)
        UcTool_EditKuikiDefine.TabIndex = 19
        UcTool_EditKuikiDefine.Title = "区域定義設定"
        UcTool_EditKuikiDefine.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' UcTool_CreateKuiki
        ' 
        UcTool_CreateKuiki.BackColor = SystemColors.Control
        UcTool_CreateKuiki.ContractHeight = 44
        UcTool_CreateKuiki.ContractImage = CType(resources.GetObject("UcTool_CreateKuiki.ContractImage"), Image)
        UcTool_CreateKuiki.Dock = DockStyle.Top
        UcTool_CreateKuiki.Expand = False
        UcTool_CreateKuiki.ExpandHeight = 44
        UcTool_CreateKuiki.ExpandImage = CType(resources.GetObject("UcTool_CreateKuiki.ExpandImage"), Image)
        UcTool_CreateKuiki.Font = New Font("Meiryo UI", 9F)
        UcTool_CreateKuiki.Image = CType(resources.GetObject("UcTool_CreateKuiki.Image"), Image)
        UcTool_CreateKuiki.ImageText = Nothing
        UcTool_CreateKuiki.Level = 0
        UcTool_CreateKuiki.Location = New Point(0, 340)
        UcTool_CreateKuiki.Margin = New Padding(0)
        UcTool_CreateKuiki.MaxExpandImageWidth = 32
        UcTool_CreateKuiki.MaxImageSize = New Size(32, 32)
        UcTool_CreateKuiki.MenuItem = Nothing
        UcTool_CreateKuiki.Name = "UcTool_CreateKuiki"
        UcTool_CreateKuiki.Padding = New Padding(6, 9, 6, 9)
        UcTool_CreateKuiki.Size = New Size(360, 53)
        UcTool_CreateKuiki.TabIndex = 15
        UcTool_CreateKuiki.Title = "区域作成"
        UcTool_CreateKuiki.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_EditLabelDefine
        ' 
        ucTool_EditLabelDefine.BackColor = SystemColors.Control
        ucTool_EditLabelDefine.ContractHeight = 44
        ucTool_EditLabelDefine.ContractImage = Nothing
        ucTool_EditLabelDefine.Dock = DockStyle.Top
        ucTool_EditLabelDefine.Expand = False
        ucTool_EditLabelDefine.ExpandHeight = 44
        ucTool_EditLabelDefine.ExpandImage = Nothing
        ucTool_EditLabelDefine.Font = New Font("Meiryo UI", 9F)
        ucTool_EditLabelDefine.Image = CType(resources.GetObject("ucTool_EditLabelDefine.Image"), Image)
        ucTool_EditLabelDefine.ImageText = Nothing
        ucTool_EditLabelDefine.Level = 0
        ucTool_EditLabelDefine.Location = New Point(0, 287)
        ucTool_EditLabelDefine.Margin = New Padding(0)
        ucTool_EditLabelDefine.MaxExpandImageWidth = 32
        ucTool_EditLabelDefine.MaxImageSize = New Size(32, 32)
        ucTool_EditLabelDefine.MenuItem = Nothing
        ucTool_EditLabelDefine.Name = "ucTool_EditLabelDefine"
        ucTool_EditLabelDefine.Padding = New Padding(6, 9, 6, 9)
        ucTool_EditLabelDefine.Size = New Size(360, 53)
        ucTool_EditLabelDefine.TabIndex = 18
        ucTool_EditLabelDefine.Title = "ラベル定義設定"
        ucTool_EditLabelDefine.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' UcTool_CreateLabel
        ' 
        UcTool_CreateLabel.BackColor = SystemColors.Control
        UcTool_CreateLabel.ContractHeight = 44
        UcTool_CreateLabel.ContractImage = CType(resources.GetObject("UcTool_CreateLabel.ContractImage"), Image)
        UcTool_CreateLabel.Dock = DockStyle.Top
        UcTool_CreateLabel.Expand = False
        UcTool_CreateLabel.ExpandHeight = 44
        UcTool_CreateLabel.ExpandImage = CType(resources.GetObject("UcTool_CreateLabel.ExpandImage"), Image)
        UcTool_CreateLabel.Font = New Font("Meiryo UI", 9F)
        UcTool_CreateLabel.Image = CType(resources.GetObject("UcTool_CreateLabel.Image"), Image)
        UcTool_CreateLabel.ImageText = Nothing
        UcTool_CreateLabel.Level = 0
        UcTool_CreateLabel.Location = New Point(0, 234)
        UcTool_CreateLabel.Margin = New Padding(0)
        UcTool_CreateLabel.MaxExpandImageWidth = 32
        UcTool_CreateLabel.MaxImageSize = New Size(32, 32)
        UcTool_CreateLabel.MenuItem = Nothing
        UcTool_CreateLabel.Name = "UcTool_CreateLabel"
        UcTool_CreateLabel.Padding = New Padding(6, 9, 6, 9)
        UcTool_CreateLabel.Size = New Size(360, 53)
        UcTool_CreateLabel.TabIndex = 14
        UcTool_CreateLabel.Title = "ラベル作成"
        UcTool_CreateLabel.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucToolContents_KouteiItem
        ' 
        ucToolContents_KouteiItem.Dock = DockStyle.Top
        ucToolContents_KouteiItem.Location = New Point(0, 170)
        ucToolContents_KouteiItem.Margin = New Padding(3, 0, 3, 0)
        ucToolContents_KouteiItem.Name = "ucToolContents_KouteiItem"
        ucToolContents_KouteiItem.Size = New Size(360, 64)
        ucToolContents_KouteiItem.TabIndex = 17
        ' 
        ' UcTool_CreateKoutei
        ' 
        UcTool_CreateKoutei.BackColor = SystemColors.Control
        UcTool_CreateKoutei.ContractHeight = 44
        UcTool_CreateKoutei.ContractImage = CType(resources.GetObject("UcTool_CreateKoutei.ContractImage"), Image)
        UcTool_CreateKoutei.Dock = DockStyle.Top
        UcTool_CreateKoutei.Expand = False
        UcTool_CreateKoutei.ExpandHeight = 44
        UcTool_CreateKoutei.ExpandImage = CType(resources.GetObject("UcTool_CreateKoutei.ExpandImage"), Image)
        UcTool_CreateKoutei.Font = New Font("Meiryo UI", 9F)
        UcTool_CreateKoutei.Image = CType(resources.GetObject("UcTool_CreateKoutei.Image"), Image)
        UcTool_CreateKoutei.ImageText = Nothing
        UcTool_CreateKoutei.Level = 0
        UcTool_CreateKoutei.Location = New Point(0, 117)
        UcTool_CreateKoutei.Margin = New Padding(0)
        UcTool_CreateKoutei.MaxExpandImageWidth = 32
        UcTool_CreateKoutei.MaxImageSize = New Size(32, 32)
        UcTool_CreateKoutei.MenuItem = Nothing
        UcTool_CreateKoutei.Name = "UcTool_CreateKoutei"
        UcTool_CreateKoutei.Padding = New Padding(6, 9, 6, 9)
        UcTool_CreateKoutei.Size = New Size(360, 53)
        UcTool_CreateKoutei.TabIndex = 13
        UcTool_CreateKoutei.Title = "工程作成"
        UcTool_CreateKoutei.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucToolContents_HinagataInfo
        ' 
        ucToolContents_HinagataInfo.Dock = DockStyle.Top
        ucToolContents_HinagataInfo.Location = New Point(0, 53)
        ucToolContents_HinagataInfo.Margin = New Padding(3, 0, 3, 0)
        ucToolContents_HinagataInfo.Name = "ucToolContents_HinagataInfo"
        ucToolContents_HinagataInfo.Size = New Size(360, 64)
        ucToolContents_HinagataInfo.TabIndex = 12
        ucToolContents_HinagataInfo.Visible = False
        ' 
        ' UcTool_HinagataInfo
        ' 
        UcTool_HinagataInfo.BackColor = SystemColors.Control
        UcTool_HinagataInfo.ContractHeight = 44
        UcTool_HinagataInfo.ContractImage = CType(resources.GetObject("UcTool_HinagataInfo.ContractImage"), Image)
        UcTool_HinagataInfo.Dock = DockStyle.Top
        UcTool_HinagataInfo.Expand = False
        UcTool_HinagataInfo.ExpandHeight = 44
        UcTool_HinagataInfo.ExpandImage = CType(resources.GetObject("UcTool_HinagataInfo.ExpandImage"), Image)
        UcTool_HinagataInfo.Font = New Font("Meiryo UI", 9F)
        UcTool_HinagataInfo.Image = CType(resources.GetObject("UcTool_HinagataInfo.Image"), Image)
        UcTool_HinagataInfo.ImageText = Nothing
        UcTool_HinagataInfo.Level = 0
        UcTool_HinagataInfo.Location = New Point(0, 0)
        UcTool_HinagataInfo.Margin = New Padding(0)
        UcTool_HinagataInfo.MaxExpandImageWidth = 32
        UcTool_HinagataInfo.MaxImageSize = New Size(32, 32)
        UcTool_HinagataInfo.MenuItem = Nothing
        UcTool_HinagataInfo.Name = "UcTool_HinagataInfo"
        UcTool_HinagataInfo.Padding = New Padding(6, 9, 6, 9)
        UcTool_HinagataInfo.Size = New Size(360, 53)
        UcTool_HinagataInfo.TabIndex = 11
        UcTool_HinagataInfo.Title = "雛形情報"
        UcTool_HinagataInfo.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        UcTool_HinagataInfo.Visible = False
        ' 
        ' tbpDousenzu
        ' 
        tbpDousenzu.BackColor = SystemColors.ControlLight
        tbpDousenzu.Controls.Add(pnlDSZ_Document)
        tbpDousenzu.Controls.Add(Panel26)
        tbpDousenzu.Controls.Add(Splitter2)
        tbpDousenzu.Controls.Add(pnlToolMenu)
        tbpDousenzu.ImageKey = "動線図"
        tbpDousenzu.Location = New Point(61, 4)
        tbpDousenzu.Margin = New Padding(4, 3, 4, 3)
        tbpDousenzu.Name = "tbpDousenzu"
        tbpDousenzu.Padding = New Padding(6, 9, 6, 9)
        tbpDousenzu.Size = New Size(1817, 1013)
        tbpDousenzu.TabIndex = 1
        tbpDousenzu.Text = "動線図"
        ' 
        ' pnlDSZ_Document
        ' 
        pnlDSZ_Document.Dock = DockStyle.Fill
        pnlDSZ_Document.Location = New Point(372, 69)
        pnlDSZ_Document.Margin = New Padding(4, 3, 4, 3)
        pnlDSZ_Document.Name = "pnlDSZ_Document"
        pnlDSZ_Document.Size = New Size(1439, 935)
        pnlDSZ_Document.TabIndex = 12
        ' 
        ' Panel26
        ' 
        Panel26.Controls.Add(ToolStrip1)
        Panel26.Dock = DockStyle.Top
        Panel26.Location = New Point(372, 9)
        Panel26.Margin = New Padding(4, 3, 4, 3)
        Panel26.Name = "Panel26"
        Panel26.Size = New Size(1439, 60)
        Panel26.TabIndex = 9
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip1.ImageScalingSize = New Size(32, 32)
        ToolStrip1.Items.AddRange(New ToolStripItem() {tsbDSZ_Pointer, tsbDSZ_Move, tsbDSZ_ZoomIn, tsbDSZ_ZoomOut, tsbAutoFit_DSZ, ToolStripSeparator1, ToolStripLabel1, tstb_X, ToolStripLabel2, tstb_Y, ToolStripLabel3, tstb_R, ToolStripSeparator2})
        ToolStrip1.Location = New Point(0, 0)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Padding = New Padding(0, 0, 4, 0)
        ToolStrip1.Size = New Size(1439, 54)
        ToolStrip1.TabIndex = 0
        ToolStrip1.Text = "ToolStrip1"
        ' 
        ' tsbDSZ_Pointer
        ' 
        tsbDSZ_Pointer.AutoSize = False
        tsbDSZ_Pointer.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbDSZ_Pointer.Image = CType(resources.GetObject("tsbDSZ_Pointer.Image"), Image)
        tsbDSZ_Pointer.ImageTransparentColor = Color.Magenta
        tsbDSZ_Pointer.Name = "tsbDSZ_Pointer"
        tsbDSZ_Pointer.Size = New Size(64, 48)
        tsbDSZ_Pointer.Text = "ポインター"
        ' 
        ' tsbDSZ_Move
        ' 
        tsbDSZ_Move.AutoSize = False
        tsbDSZ_Move.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbDSZ_Move.Image = CType(resources.GetObject("tsbDSZ_Move.Image"), Image)
        tsbDSZ_Move.ImageTransparentColor = Color.Magenta
        tsbDSZ_Move.Name = "tsbDSZ_Move"
        tsbDSZ_Move.Size = New Size(64, 48)
        tsbDSZ_Move.Text = "移動"
        ' 
        ' tsbDSZ_ZoomIn
        ' 
        tsbDSZ_ZoomIn.AutoSize = False
        tsbDSZ_ZoomIn.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbDSZ_ZoomIn.Image = CType(resources.GetObject("tsbDSZ_ZoomIn.Image"), Image)
        tsbDSZ_ZoomIn.ImageTransparentColor = Color.Magenta
        tsbDSZ_ZoomIn.Name = "tsbDSZ_ZoomIn"
        tsbDSZ_ZoomIn.Size = New Size(64, 48)
        tsbDSZ_ZoomIn.Text = "ズームイン"
        ' 
        ' tsbDSZ_ZoomOut
        ' 
        tsbDSZ_ZoomOut.AutoSize = False
        tsbDSZ_ZoomOut.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbDSZ_ZoomOut.Image = CType(resources.GetObject("tsbDSZ_ZoomOut.Image"), Image)
        tsbDSZ_ZoomOut.ImageTransparentColor = Color.Magenta
        tsbDSZ_ZoomOut.Name = "tsbDSZ_ZoomOut"
        tsbDSZ_ZoomOut.Size = New Size(64, 48)
        tsbDSZ_ZoomOut.Text = "ズームアウト"
        ' 
        ' tsbAutoFit_DSZ
        ' 
        tsbAutoFit_DSZ.AutoSize = False
        tsbAutoFit_DSZ.DisplayStyle = ToolStripItemDisplayStyle.Image
        tsbAutoFit_DSZ.Image = CType(resources.GetObject("tsbAutoFit_DSZ.Image"), Image)
        tsbAutoFit_DSZ.ImageTransparentColor = Color.Teal
        tsbAutoFit_DSZ.Name = "tsbAutoFit_DSZ"
        tsbAutoFit_DSZ.Size = New Size(64, 48)
        tsbAutoFit_DSZ.Text = "ズームアウト"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(6, 54)
        ' 
        ' ToolStripLabel1
        ' 
        ToolStripLabel1.AutoSize = False
        ToolStripLabel1.Name = "ToolStripLabel1"
        ToolStripLabel1.Size = New Size(48, 48)
        ToolStripLabel1.Text = "X"
        ToolStripLabel1.Visible = False
        ' 
        ' tstb_X
        ' 
        tstb_X.Name = "tstb_X"
        tstb_X.Size = New Size(102, 54)
        tstb_X.Visible = False
        ' 
        ' ToolStripLabel2
        ' 
        ToolStripLabel2.AutoSize = False
        ToolStripLabel2.Name = "ToolStripLabel2"
        ToolStripLabel2.Size = New Size(48, 48)
        ToolStripLabel2.Text = "Y"
        ToolStripLabel2.Visible = False
        ' 
        ' tstb_Y
        ' 
        tstb_Y.Name = "tstb_Y"
        tstb_Y.Size = New Size(102, 54)
        tstb_Y.Visible = False
        ' 
        ' ToolStripLabel3
        ' 
        ToolStripLabel3.AutoSize = False
        ToolStripLabel3.Name = "ToolStripLabel3"
        ToolStripLabel3.Size = New Size(72, 48)
        ToolStripLabel3.Text = "回転"
        ToolStripLabel3.Visible = False
        ' 
        ' tstb_R
        ' 
        tstb_R.Name = "tstb_R"
        tstb_R.Size = New Size(102, 54)
        tstb_R.Visible = False
        ' 
        ' ToolStripSeparator2
        ' 
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        ToolStripSeparator2.Size = New Size(6, 54)
        ToolStripSeparator2.Visible = False
        ' 
        ' Splitter2
        ' 
        Splitter2.Location = New Point(366, 9)
        Splitter2.Margin = New Padding(4, 3, 4, 3)
        Splitter2.Name = "Splitter2"
        Splitter2.Size = New Size(6, 995)
        Splitter2.TabIndex = 11
        Splitter2.TabStop = False
        ' 
        ' pnlToolMenu
        ' 
        pnlToolMenu.AutoScroll = True
        pnlToolMenu.Controls.Add(UcToolItem5)
        pnlToolMenu.Controls.Add(ucTool_EditDousenDefine)
        pnlToolMenu.Controls.Add(ucTool_SetDousen)
        pnlToolMenu.Controls.Add(ucToolContents_ImageButton)
        pnlToolMenu.Controls.Add(ucTool_LayoutShapes)
        pnlToolMenu.Controls.Add(ucTool_SetBaseX)
        pnlToolMenu.Controls.Add(ucTool_SetBaseY)
        pnlToolMenu.Controls.Add(ucTool_SetBase)
        pnlToolMenu.Controls.Add(ucToolContents_OpenFloorImage)
        pnlToolMenu.Controls.Add(ucTool_SetFloorImage)
        pnlToolMenu.Dock = DockStyle.Left
        pnlToolMenu.Location = New Point(6, 9)
        pnlToolMenu.Margin = New Padding(4, 3, 4, 3)
        pnlToolMenu.Name = "pnlToolMenu"
        pnlToolMenu.Size = New Size(360, 995)
        pnlToolMenu.TabIndex = 10
        ' 
        ' UcToolItem5
        ' 
        UcToolItem5.BackColor = SystemColors.Control
        UcToolItem5.ContractHeight = 44
        UcToolItem5.ContractImage = CType(resources.GetObject("UcToolItem5.ContractImage"), Image)
        UcToolItem5.Dock = DockStyle.Top
        UcToolItem5.Expand = False
        UcToolItem5.ExpandHeight = 44
        UcToolItem5.ExpandImage = CType(resources.GetObject("UcToolItem5.ExpandImage"), Image)
        UcToolItem5.Font = New Font("Meiryo UI", 9F)
        UcToolItem5.Image = CType(resources.GetObject("UcToolItem5.Image"), Image)
        UcToolItem5.ImageText = Nothing
        UcToolItem5.Level = 0
        UcToolItem5.Location = New Point(0, 499)
        UcToolItem5.Margin = New Padding(0)
        UcToolItem5.MaxExpandImageWidth = 32
        UcToolItem5.MaxImageSize = New Size(32, 32)
        UcToolItem5.MenuItem = Nothing
        UcToolItem5.Name = "UcToolItem5"
        UcToolItem5.Padding = New Padding(6, 9, 6, 9)
        UcToolItem5.Size = New Size(360, 53)
        UcToolItem5.TabIndex = 9
        UcToolItem5.Title = "印刷"
        UcToolItem5.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        UcToolItem5.Visible = False
        ' 
        ' ucTool_EditDousenDefine
        ' 
        ucTool_EditDousenDefine.BackColor = SystemColors.Control
        ucTool_EditDousenDefine.ContractHeight = 44
        ucTool_EditDousenDefine.ContractImage = Nothing
        ucTool_EditDousenDefine.Dock = DockStyle.Top
        ucTool_EditDousenDefine.Expand = False
        ucTool_EditDousenDefine.ExpandHeight = 44
        ucTool_EditDousenDefine.ExpandImage = Nothing
        ucTool_EditDousenDefine.Font = New Font("Meiryo UI", 9F)
        ucTool_EditDousenDefine.Image = CType(resources.GetObject("ucTool_EditDousenDefine.Image"), Image)
        ucTool_EditDousenDefine.ImageText = Nothing
        ucTool_EditDousenDefine.Level = 0
        ucTool_EditDousenDefine.Location = New Point(0, 446)
        ucTool_EditDousenDefine.Margin = New Padding(0)
        ucTool_EditDousenDefine.MaxExpandImageWidth = 32
        ucTool_EditDousenDefine.MaxImageSize = New Size(32, 32)
        ucTool_EditDousenDefine.MenuItem = Nothing
        ucTool_EditDousenDefine.Name = "ucTool_EditDousenDefine"
        ucTool_EditDousenDefine.Padding = New Padding(6, 9, 6, 9)
        ucTool_EditDousenDefine.Size = New Size(360, 53)
        ucTool_EditDousenDefine.TabIndex = 13
        ucTool_EditDousenDefine.Title = "動線定義設定"
        ucTool_EditDousenDefine.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_SetDousen
        ' 
        ucTool_SetDousen.BackColor = SystemColors.Control
        ucTool_SetDousen.ContractHeight = 44
        ucTool_SetDousen.ContractImage = CType(resources.GetObject("ucTool_SetDousen.ContractImage"), Image)
        ucTool_SetDousen.Dock = DockStyle.Top
        ucTool_SetDousen.Expand = False
        ucTool_SetDousen.ExpandHeight = 44
        ucTool_SetDousen.ExpandImage = CType(resources.GetObject("ucTool_SetDousen.ExpandImage"), Image)
        ucTool_SetDousen.Font = New Font("Meiryo UI", 9F)
        ucTool_SetDousen.Image = CType(resources.GetObject("ucTool_SetDousen.Image"), Image)
        ucTool_SetDousen.ImageText = Nothing
        ucTool_SetDousen.Level = 0
        ucTool_SetDousen.Location = New Point(0, 393)
        ucTool_SetDousen.Margin = New Padding(0)
        ucTool_SetDousen.MaxExpandImageWidth = 32
        ucTool_SetDousen.MaxImageSize = New Size(32, 32)
        ucTool_SetDousen.MenuItem = Nothing
        ucTool_SetDousen.Name = "ucTool_SetDousen"
        ucTool_SetDousen.Padding = New Padding(6, 9, 6, 9)
        ucTool_SetDousen.Size = New Size(360, 53)
        ucTool_SetDousen.TabIndex = 8
        ucTool_SetDousen.Title = "動線作成"
        ucTool_SetDousen.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucToolContents_ImageButton
        ' 
        ucToolContents_ImageButton.Dock = DockStyle.Top
        ucToolContents_ImageButton.Location = New Point(0, 329)
        ucToolContents_ImageButton.Margin = New Padding(3, 0, 3, 0)
        ucToolContents_ImageButton.Name = "ucToolContents_ImageButton"
        ucToolContents_ImageButton.Size = New Size(360, 64)
        ucToolContents_ImageButton.TabIndex = 14
        ' 
        ' ucTool_LayoutShapes
        ' 
        ucTool_LayoutShapes.BackColor = SystemColors.Control
        ucTool_LayoutShapes.ContractHeight = 44
        ucTool_LayoutShapes.ContractImage = CType(resources.GetObject("ucTool_LayoutShapes.ContractImage"), Image)
        ucTool_LayoutShapes.Dock = DockStyle.Top
        ucTool_LayoutShapes.Expand = False
        ucTool_LayoutShapes.ExpandHeight = 44
        ucTool_LayoutShapes.ExpandImage = CType(resources.GetObject("ucTool_LayoutShapes.ExpandImage"), Image)
        ucTool_LayoutShapes.Font = New Font("Meiryo UI", 9F)
        ucTool_LayoutShapes.Image = CType(resources.GetObject("ucTool_LayoutShapes.Image"), Image)
        ucTool_LayoutShapes.ImageText = Nothing
        ucTool_LayoutShapes.Level = 0
        ucTool_LayoutShapes.Location = New Point(0, 276)
        ucTool_LayoutShapes.Margin = New Padding(0)
        ucTool_LayoutShapes.MaxExpandImageWidth = 32
        ucTool_LayoutShapes.MaxImageSize = New Size(32, 32)
        ucTool_LayoutShapes.MenuItem = Nothing
        ucTool_LayoutShapes.Name = "ucTool_LayoutShapes"
        ucTool_LayoutShapes.Padding = New Padding(6, 9, 6, 9)
        ucTool_LayoutShapes.Size = New Size(360, 53)
        ucTool_LayoutShapes.TabIndex = 7
        ucTool_LayoutShapes.Title = "図形配置"
        ucTool_LayoutShapes.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_SetBaseX
        ' 
        ucTool_SetBaseX.BackColor = SystemColors.Control
        ucTool_SetBaseX.ContractHeight = 44
        ucTool_SetBaseX.ContractImage = Nothing
        ucTool_SetBaseX.Dock = DockStyle.Top
        ucTool_SetBaseX.Expand = False
        ucTool_SetBaseX.ExpandHeight = 44
        ucTool_SetBaseX.ExpandImage = Nothing
        ucTool_SetBaseX.Font = New Font("Meiryo UI", 9F)
        ucTool_SetBaseX.Image = CType(resources.GetObject("ucTool_SetBaseX.Image"), Image)
        ucTool_SetBaseX.ImageText = Nothing
        ucTool_SetBaseX.Level = 0
        ucTool_SetBaseX.Location = New Point(0, 223)
        ucTool_SetBaseX.Margin = New Padding(0)
        ucTool_SetBaseX.MaxExpandImageWidth = 32
        ucTool_SetBaseX.MaxImageSize = New Size(32, 32)
        ucTool_SetBaseX.MenuItem = Nothing
        ucTool_SetBaseX.Name = "ucTool_SetBaseX"
        ucTool_SetBaseX.Padding = New Padding(6, 9, 6, 9)
        ucTool_SetBaseX.Size = New Size(360, 53)
        ucTool_SetBaseX.TabIndex = 12
        ucTool_SetBaseX.Title = "基準尺度 横"
        ucTool_SetBaseX.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_SetBaseY
        ' 
        ucTool_SetBaseY.BackColor = SystemColors.Control
        ucTool_SetBaseY.ContractHeight = 44
        ucTool_SetBaseY.ContractImage = Nothing
        ucTool_SetBaseY.Dock = DockStyle.Top
        ucTool_SetBaseY.Expand = False
        ucTool_SetBaseY.ExpandHeight = 44
        ucTool_SetBaseY.ExpandImage = Nothing
        ucTool_SetBaseY.Font = New Font("Meiryo UI", 9F)
        ucTool_SetBaseY.Image = CType(resources.GetObject("ucTool_SetBaseY.Image"), Image)
        ucTool_SetBaseY.ImageText = Nothing
        ucTool_SetBaseY.Level = 0
        ucTool_SetBaseY.Location = New Point(0, 170)
        ucTool_SetBaseY.Margin = New Padding(0)
        ucTool_SetBaseY.MaxExpandImageWidth = 32
        ucTool_SetBaseY.MaxImageSize = New Size(32, 32)
        ucTool_SetBaseY.MenuItem = Nothing
        ucTool_SetBaseY.Name = "ucTool_SetBaseY"
        ucTool_SetBaseY.Padding = New Padding(6, 9, 6, 9)
        ucTool_SetBaseY.Size = New Size(360, 53)
        ucTool_SetBaseY.TabIndex = 11
        ucTool_SetBaseY.Title = "基準尺度 縦"
        ucTool_SetBaseY.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_SetBase
        ' 
        ucTool_SetBase.BackColor = SystemColors.Control
        ucTool_SetBase.ContractHeight = 44
        ucTool_SetBase.ContractImage = CType(resources.GetObject("ucTool_SetBase.ContractImage"), Image)
        ucTool_SetBase.Dock = DockStyle.Top
        ucTool_SetBase.Expand = False
        ucTool_SetBase.ExpandHeight = 44
        ucTool_SetBase.ExpandImage = CType(resources.GetObject("ucTool_SetBase.ExpandImage"), Image)
        ucTool_SetBase.Font = New Font("Meiryo UI", 9F)
        ucTool_SetBase.Image = CType(resources.GetObject("ucTool_SetBase.Image"), Image)
        ucTool_SetBase.ImageText = Nothing
        ucTool_SetBase.Level = 0
        ucTool_SetBase.Location = New Point(0, 117)
        ucTool_SetBase.Margin = New Padding(0)
        ucTool_SetBase.MaxExpandImageWidth = 32
        ucTool_SetBase.MaxImageSize = New Size(32, 32)
        ucTool_SetBase.MenuItem = Nothing
        ucTool_SetBase.Name = "ucTool_SetBase"
        ucTool_SetBase.Padding = New Padding(6, 9, 6, 9)
        ucTool_SetBase.Size = New Size(360, 53)
        ucTool_SetBase.TabIndex = 6
        ucTool_SetBase.Title = "基準尺度"
        ucTool_SetBase.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucToolContents_OpenFloorImage
        ' 
        ucToolContents_OpenFloorImage.Dock = DockStyle.Top
        ucToolContents_OpenFloorImage.Location = New Point(0, 53)
        ucToolContents_OpenFloorImage.Margin = New Padding(3, 0, 3, 0)
        ucToolContents_OpenFloorImage.Name = "ucToolContents_OpenFloorImage"
        ucToolContents_OpenFloorImage.Size = New Size(360, 64)
        ucToolContents_OpenFloorImage.TabIndex = 10
        ' 
        ' ucTool_SetFloorImage
        ' 
        ucTool_SetFloorImage.BackColor = SystemColors.Control
        ucTool_SetFloorImage.ContractHeight = 44
        ucTool_SetFloorImage.ContractImage = CType(resources.GetObject("ucTool_SetFloorImage.ContractImage"), Image)
        ucTool_SetFloorImage.Dock = DockStyle.Top
        ucTool_SetFloorImage.Expand = False
        ucTool_SetFloorImage.ExpandHeight = 44
        ucTool_SetFloorImage.ExpandImage = CType(resources.GetObject("ucTool_SetFloorImage.ExpandImage"), Image)
        ucTool_SetFloorImage.Font = New Font("Meiryo UI", 9F)
        ucTool_SetFloorImage.Image = CType(resources.GetObject("ucTool_SetFloorImage.Image"), Image)
        ucTool_SetFloorImage.ImageText = Nothing
        ucTool_SetFloorImage.Level = 0
        ucTool_SetFloorImage.Location = New Point(0, 0)
        ucTool_SetFloorImage.Margin = New Padding(0)
        ucTool_SetFloorImage.MaxExpandImageWidth = 32
        ucTool_SetFloorImage.MaxImageSize = New Size(32, 32)
        ucTool_SetFloorImage.MenuItem = Nothing
        ucTool_SetFloorImage.Name = "ucTool_SetFloorImage"
        ucTool_SetFloorImage.Padding = New Padding(6, 9, 6, 9)
        ucTool_SetFloorImage.Size = New Size(360, 53)
        ucTool_SetFloorImage.TabIndex = 5
        ucTool_SetFloorImage.Title = "図面設定"
        ucTool_SetFloorImage.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ImageList1
        ' 
        ImageList1.ColorDepth = ColorDepth.Depth32Bit
        ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), ImageListStreamer)
        ImageList1.TransparentColor = Color.Transparent
        ImageList1.Images.SetKeyName(0, "基本情報")
        ImageList1.Images.SetKeyName(1, "動線図")
        ImageList1.Images.SetKeyName(2, "工程表")
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.ImageScalingSize = New Size(32, 32)
        MenuStrip1.Items.AddRange(New ToolStripItem() {tsmFile, tsmEdit, tsmView, tsmHelp})
        MenuStrip1.Location = New Point(0, 0)
        MenuStrip1.Name = "MenuStrip1"
        MenuStrip1.Padding = New Padding(6, 3, 0, 3)
        MenuStrip1.Size = New Size(1894, 42)
        MenuStrip1.TabIndex = 6
        MenuStrip1.Text = "MenuStrip1"
        ' 
        ' tsmFile
        ' 
        tsmFile.DropDownItems.AddRange(New ToolStripItem() {tsmFile_New, tsmFile_Open, ToolStripMenuItem1, tsmFile_Save, tsmFile_SaveAs, ToolStripMenuItem4, tsmFile_Print, ToolStripMenuItem5, tsmFile_End})
        tsmFile.Name = "tsmFile"
        tsmFile.Size = New Size(128, 36)
        tsmFile.Text = "ファイル(&F)"
        ' 
        ' tsmFile_New
        ' 
        tsmFile_New.Name = "tsmFile_New"
        tsmFile_New.ShortcutKeys = CType((Keys.Control Or Keys.N), Keys)
        tsmFile_New.Size = New Size(360, 44)
        tsmFile_New.Text = "新規作成"
        ' 
        ' tsmFile_Open
        ' 
        tsmFile_Open.Name = "tsmFile_Open"
        tsmFile_Open.ShortcutKeys = CType((Keys.Control Or Keys.O), Keys)
        tsmFile_Open.Size = New Size(360, 44)
        tsmFile_Open.Text = "開く"
        ' 
        ' ToolStripMenuItem1
        ' 
        ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        ToolStripMenuItem1.Size = New Size(357, 6)
        ' 
        ' tsmFile_Save
        ' 
        tsmFile_Save.Name = "tsmFile_Save"
        tsmFile_Save.ShortcutKeyDisplayString = ""
        tsmFile_Save.ShortcutKeys = CType((Keys.Control Or Keys.S), Keys)
        tsmFile_Save.Size = New Size(360, 44)
        tsmFile_Save.Text = "保存する"
        ' 
        ' tsmFile_SaveAs
        ' 
        tsmFile_SaveAs.Name = "tsmFile_SaveAs"
        tsmFile_SaveAs.Size = New Size(360, 44)
        tsmFile_SaveAs.Text = "名前を付けて保存する"
        ' 
        ' ToolStripMenuItem4
        ' 
        ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        ToolStripMenuItem4.Size = New Size(357, 6)
        ' 
        ' tsmFile_Print
        ' 
        tsmFile_Print.Name = "tsmFile_Print"
        tsmFile_Print.Size = New Size(360, 44)
        tsmFile_Print.Text = "印刷"
        ' 
        ' ToolStripMenuItem5
        ' 
        ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        ToolStripMenuItem5.Size = New Size(357, 6)
        ' 
        ' tsmFile_End
        ' 
        tsmFile_End.Name = "tsmFile_End"
        tsmFile_End.Size = New Size(360, 44)
        tsmFile_End.Text = "終了(&X)"
        ' 
        ' tsmEdit
        ' 
        tsmEdit.DropDownItems.AddRange(New ToolStripItem() {mnuUndo, mnuRedo, ToolStripMenuItem2, 切り取りToolStripMenuItem, コピーToolStripMenuItem, 貼り付けToolStripMenuItem, 削除ToolStripMenuItem, ToolStripMenuItem3, すべて選択ToolStripMenuItem})
        tsmEdit.Name = "tsmEdit"
        tsmEdit.Size = New Size(108, 36)
        tsmEdit.Text = "編集(&E)"
        tsmEdit.Visible = False
        ' 
        ' mnuUndo
        ' 
        mnuUndo.Name = "mnuUndo"
        mnuUndo.Size = New Size(253, 44)
        mnuUndo.Text = "元に戻す"
        ' 
        ' mnuRedo
        ' 
        mnuRedo.Name = "mnuRedo"
        mnuRedo.Size = New Size(253, 44)
        mnuRedo.Text = "やり直す"
        ' 
        ' ToolStripMenuItem2
        ' 
        ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        ToolStripMenuItem2.Size = New Size(250, 6)
        ' 
        ' 切り取りToolStripMenuItem
        ' 
        切り取りToolStripMenuItem.Name = "切り取りToolStripMenuItem"
        切り取りToolStripMenuItem.Size = New Size(253, 44)
        切り取りToolStripMenuItem.Text = "切り取り"
        ' 
        ' コピーToolStripMenuItem
        ' 
        コピーToolStripMenuItem.Name = "コピーToolStripMenuItem"
        コピーToolStripMenuItem.Size = New Size(253, 44)
        コピーToolStripMenuItem.Text = "コピー"
        ' 
        ' 貼り付けToolStripMenuItem
        ' 
        貼り付けToolStripMenuItem.Name = "貼り付けToolStripMenuItem"
        貼り付けToolStripMenuItem.Size = New Size(253, 44)
        貼り付けToolStripMenuItem.Text = "貼り付け"
        ' 
        ' 削除ToolStripMenuItem
        ' 
        削除ToolStripMenuItem.Name = "削除ToolStripMenuItem"
        削除ToolStripMenuItem.Size = New Size(253, 44)
        削除ToolStripMenuItem.Text = "削除"
        ' 
        ' ToolStripMenuItem3
        ' 
        ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        ToolStripMenuItem3.Size = New Size(250, 6)
        ' 
        ' すべて選択ToolStripMenuItem
        ' 
        すべて選択ToolStripMenuItem.Name = "すべて選択ToolStripMenuItem"
        すべて選択ToolStripMenuItem.Size = New Size(253, 44)
        すべて選択ToolStripMenuItem.Text = "すべて選択"
        ' 
        ' tsmView
        ' 
        tsmView.DropDownItems.AddRange(New ToolStripItem() {tsmView_JapaneseDate})
        tsmView.Name = "tsmView"
        tsmView.Size = New Size(111, 36)
        tsmView.Text = "表示(&V)"
        ' 
        ' tsmView_JapaneseDate
        ' 
        tsmView_JapaneseDate.Checked = True
        tsmView_JapaneseDate.CheckState = CheckState.Checked
        tsmView_JapaneseDate.Name = "tsmView_JapaneseDate"
        tsmView_JapaneseDate.Size = New Size(390, 44)
        tsmView_JapaneseDate.Text = "給食日を和暦で表示する"
        ' 
        ' tsmHelp
        ' 
        tsmHelp.DropDownItems.AddRange(New ToolStripItem() {mnuLicenseInfo, mnuVersionInfo})
        tsmHelp.Name = "tsmHelp"
        tsmHelp.Size = New Size(123, 36)
        tsmHelp.Text = "ヘルプ(&H)"
        ' 
        ' mnuLicenseInfo
        ' 
        mnuLicenseInfo.Name = "mnuLicenseInfo"
        mnuLicenseInfo.Size = New Size(285, 44)
        mnuLicenseInfo.Text = "ライセンス情報"
        ' 
        ' mnuVersionInfo
        ' 
        mnuVersionInfo.Name = "mnuVersionInfo"
        mnuVersionInfo.Size = New Size(285, 44)
        mnuVersionInfo.Text = "バージョン情報"
        ' 
        ' Panel14
        ' 
        Panel14.BackColor = SystemColors.ControlLight
        Panel14.Controls.Add(tbcMain)
        Panel14.Dock = DockStyle.Fill
        Panel14.Location = New Point(0, 42)
        Panel14.Margin = New Padding(4, 3, 4, 3)
        Panel14.Name = "Panel14"
        Panel14.Padding = New Padding(6, 9, 6, 9)
        Panel14.Size = New Size(1894, 1039)
        Panel14.TabIndex = 8
        ' 
        ' FrmMain
        ' 
        AutoScaleDimensions = New SizeF(13F, 32F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1894, 1123)
        Controls.Add(Panel14)
        Controls.Add(StatusStrip1)
        Controls.Add(MenuStrip1)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        KeyPreview = True
        Margin = New Padding(4, 3, 4, 3)
        Name = "FrmMain"
        StartPosition = FormStartPosition.CenterScreen
        Text = "給食プランナー"
        StatusStrip1.ResumeLayout(False)
        StatusStrip1.PerformLayout()
        tbcMain.ResumeLayout(False)
        tbpBasicInformation.ResumeLayout(False)
        tbpKouteihytou.ResumeLayout(False)
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        ToolStrip2.ResumeLayout(False)
        ToolStrip2.PerformLayout()
        Panel2.ResumeLayout(False)
        tbpDousenzu.ResumeLayout(False)
        Panel26.ResumeLayout(False)
        Panel26.PerformLayout()
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        pnlToolMenu.ResumeLayout(False)
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        Panel14.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
