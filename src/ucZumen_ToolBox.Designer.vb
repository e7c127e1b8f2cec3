<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucZumen_ToolBox
    Inherits ucToolBox_Base

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim ComponentResourceManager1 As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(ucZumen_ToolBox))
        ucTool_Pointer = New ucToolItem()
        ucTool_Zumen = New ucToolItem()
        ucTool_Move = New ucToolItem()
        ucTool_ZoomIn = New ucToolItem()
        ucTool_ZoomOut = New ucToolItem()
        SuspendLayout()
        ' 
        ' ucTool_Pointer
        ' 
        ucTool_Pointer.BackColor = SystemColors.Control
        ucTool_Pointer.ContractHeight = 44
        ucTool_Pointer.ContractImage = Nothing
        ucTool_Pointer.Dock = DockStyle.Top
        ucTool_Pointer.Expand = False
        ucTool_Pointer.ExpandHeight = 44
        ucTool_Pointer.ExpandImage = Nothing
        ucTool_Pointer.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point)
        ucTool_Pointer.Image = CType(ComponentResourceManager1.GetObject("ucTool_Pointer.Image"), Image)
        ucTool_Pointer.ImageText = Nothing
        ucTool_Pointer.Level = 0
        ucTool_Pointer.Location = New Point(0, 49)
        ucTool_Pointer.Margin = New Padding(6, 10, 6, 10)
        ucTool_Pointer.MaxExpandImageWidth = 36
        ucTool_Pointer.MaxImageSize = New Size(36, 36)
        ucTool_Pointer.MenuItem = Nothing
        ucTool_Pointer.Name = "ucTool_Pointer"
        ucTool_Pointer.Padding = New Padding(4, 5, 4, 5)
        ucTool_Pointer.Size = New Size(478, 44)
        ucTool_Pointer.TabIndex = 3
        ucTool_Pointer.Title = "ポインター"
        ucTool_Pointer.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_Zumen
        ' 
        ucTool_Zumen.BackColor = SystemColors.Control
        ucTool_Zumen.ContractHeight = 44
        ucTool_Zumen.ContractImage = CType(ComponentResourceManager1.GetObject("ucTool_Zumen.ContractImage"), Image)
        ucTool_Zumen.Dock = DockStyle.Top
        ucTool_Zumen.Expand = True
        ucTool_Zumen.ExpandHeight = 44
        ucTool_Zumen.ExpandImage = CType(ComponentResourceManager1.GetObject("ucTool_Zumen.ExpandImage"), Image)
        ucTool_Zumen.Font = New Font("Meiryo UI", 9F, FontStyle.Bold, GraphicsUnit.Point)
        ucTool_Zumen.ForeColor = Color.Black
        ucTool_Zumen.Image = CType(ComponentResourceManager1.GetObject("ucTool_Zumen.Image"), Image)
        ucTool_Zumen.ImageText = Nothing
        ucTool_Zumen.Level = 0
        ucTool_Zumen.Location = New Point(0, 0)
        ucTool_Zumen.Margin = New Padding(6, 10, 6, 10)
        ucTool_Zumen.MaxExpandImageWidth = 36
        ucTool_Zumen.MaxImageSize = New Size(0, 36)
        ucTool_Zumen.MenuItem = Nothing
        ucTool_Zumen.Name = "ucTool_Zumen"
        ucTool_Zumen.Padding = New Padding(4, 5, 4, 5)
        ucTool_Zumen.Size = New Size(478, 49)
        ucTool_Zumen.TabIndex = 2
        ucTool_Zumen.Title = "全般"
        ucTool_Zumen.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_Move
        ' 
        ucTool_Move.BackColor = SystemColors.Control
        ucTool_Move.ContractHeight = 44
        ucTool_Move.ContractImage = Nothing
        ucTool_Move.Dock = DockStyle.Top
        ucTool_Move.Expand = False
        ucTool_Move.ExpandHeight = 44
        ucTool_Move.ExpandImage = Nothing
        ucTool_Move.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point)
        ucTool_Move.Image = CType(ComponentResourceManager1.GetObject("ucTool_Move.Image"), Image)
        ucTool_Move.ImageText = Nothing
        ucTool_Move.Level = 0
        ucTool_Move.Location = New Point(0, 93)
        ucTool_Move.Margin = New Padding(6, 10, 6, 10)
        ucTool_Move.MaxExpandImageWidth = 36
        ucTool_Move.MaxImageSize = New Size(36, 36)
        ucTool_Move.MenuItem = Nothing
        ucTool_Move.Name = "ucTool_Move"
        ucTool_Move.Padding = New Padding(4, 5, 4, 5)
        ucTool_Move.Size = New Size(478, 44)
        ucTool_Move.TabIndex = 3
        ucTool_Move.Title = "移動"
        ucTool_Move.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_ZoomIn
        ' 
        ucTool_ZoomIn.BackColor = SystemColors.Control
        ucTool_ZoomIn.ContractHeight = 44
        ucTool_ZoomIn.ContractImage = Nothing
        ucTool_ZoomIn.Dock = DockStyle.Top
        ucTool_ZoomIn.Expand = False
        ucTool_ZoomIn.ExpandHeight = 44
        ucTool_ZoomIn.ExpandImage = Nothing
        ucTool_ZoomIn.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point)
        ucTool_ZoomIn.Image = CType(ComponentResourceManager1.GetObject("ucTool_ZoomIn.Image"), Image)
        ucTool_ZoomIn.ImageText = Nothing
        ucTool_ZoomIn.Level = 0
        ucTool_ZoomIn.Location = New Point(0, 137)
        ucTool_ZoomIn.Margin = New Padding(6, 10, 6, 10)
        ucTool_ZoomIn.MaxExpandImageWidth = 36
        ucTool_ZoomIn.MaxImageSize = New Size(36, 36)
        ucTool_ZoomIn.MenuItem = Nothing
        ucTool_ZoomIn.Name = "ucTool_ZoomIn"
        ucTool_ZoomIn.Padding = New Padding(4, 5, 4, 5)
        ucTool_ZoomIn.Size = New Size(478, 44)
        ucTool_ZoomIn.TabIndex = 4
        ucTool_ZoomIn.Title = "ズームイン"
        ucTool_ZoomIn.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucTool_ZoomOut
        ' 
        ucTool_ZoomOut.BackColor = SystemColors.Control
        ucTool_ZoomOut.ContractHeight = 44
        ucTool_ZoomOut.ContractImage = Nothing
        ucTool_ZoomOut.Dock = DockStyle.Top
        ucTool_ZoomOut.Expand = False
        ucTool_ZoomOut.ExpandHeight = 44
        ucTool_ZoomOut.ExpandImage = Nothing
        ucTool_ZoomOut.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point)
        ucTool_ZoomOut.Image = CType(ComponentResourceManager1.GetObject("ucTool_ZoomOut.Image"), Image)
        ucTool_ZoomOut.ImageText = Nothing
        ucTool_ZoomOut.Level = 0
        ucTool_ZoomOut.Location = New Point(0, 181)
        ucTool_ZoomOut.Margin = New Padding(6, 10, 6, 10)
        ucTool_ZoomOut.MaxExpandImageWidth = 36
        ucTool_ZoomOut.MaxImageSize = New Size(36, 36)
        ucTool_ZoomOut.MenuItem = Nothing
        ucTool_ZoomOut.Name = "ucTool_ZoomOut"
        ucTool_ZoomOut.Padding = New Padding(4, 5, 4, 5)
        ucTool_ZoomOut.Size = New Size(478, 44)
        ucTool_ZoomOut.TabIndex = 5
        ucTool_ZoomOut.Title = "ズームアウト"
        ucTool_ZoomOut.TransparentColor = Color.FromArgb(CByte(0), CByte(128), CByte(128))
        ' 
        ' ucZumen_ToolBox
        ' 
        AutoScaleDimensions = New SizeF(192F, 192F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.LightGray
        Controls.Add(ucTool_ZoomOut)
        Controls.Add(ucTool_ZoomIn)
        Controls.Add(ucTool_Move)
        Controls.Add(ucTool_Pointer)
        Controls.Add(ucTool_Zumen)
        Margin = New Padding(10)
        Name = "ucZumen_ToolBox"
        Size = New Size(478, 320)
        ResumeLayout(False)

    End Sub

    Friend WithEvents ucTool_Pointer As ucToolItem
    Friend WithEvents ucTool_Zumen As ucToolItem
    Friend WithEvents ucTool_Move As ucToolItem
    Friend WithEvents ucTool_ZoomIn As ucToolItem
    Friend WithEvents ucTool_ZoomOut As ucToolItem
End Class
