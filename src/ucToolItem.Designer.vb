<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucToolItem
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Icon = New System.Windows.Forms.PictureBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.IconExpand = New System.Windows.Forms.PictureBox()
        Me.picCanvas = New System.Windows.Forms.PictureBox()
        Me.pnlNodeLevel = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlChildren = New System.Windows.Forms.Panel()
        CType(Me.Icon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IconExpand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCanvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Icon
        '
        Me.Icon.BackColor = System.Drawing.Color.Transparent
        Me.Icon.Dock = System.Windows.Forms.DockStyle.Left
        Me.Icon.Location = New System.Drawing.Point(0, 0)
        Me.Icon.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Icon.Name = "Icon"
        Me.Icon.Size = New System.Drawing.Size(24, 36)
        Me.Icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Icon.TabIndex = 0
        Me.Icon.TabStop = False
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Teal
        '
        'IconExpand
        '
        Me.IconExpand.BackColor = System.Drawing.Color.Transparent
        Me.IconExpand.Dock = System.Windows.Forms.DockStyle.Right
        Me.IconExpand.Location = New System.Drawing.Point(228, 0)
        Me.IconExpand.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.IconExpand.Name = "IconExpand"
        Me.IconExpand.Size = New System.Drawing.Size(36, 36)
        Me.IconExpand.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.IconExpand.TabIndex = 2
        Me.IconExpand.TabStop = False
        '
        'picCanvas
        '
        Me.picCanvas.BackColor = System.Drawing.Color.Transparent
        Me.picCanvas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picCanvas.Location = New System.Drawing.Point(48, 0)
        Me.picCanvas.Name = "picCanvas"
        Me.picCanvas.Size = New System.Drawing.Size(180, 36)
        Me.picCanvas.TabIndex = 3
        Me.picCanvas.TabStop = False
        '
        'pnlNodeLevel
        '
        Me.pnlNodeLevel.BackColor = System.Drawing.Color.Transparent
        Me.pnlNodeLevel.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlNodeLevel.Location = New System.Drawing.Point(24, 0)
        Me.pnlNodeLevel.Name = "pnlNodeLevel"
        Me.pnlNodeLevel.Size = New System.Drawing.Size(24, 36)
        Me.pnlNodeLevel.TabIndex = 4
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.picCanvas)
        Me.Panel1.Controls.Add(Me.pnlNodeLevel)
        Me.Panel1.Controls.Add(Me.IconExpand)
        Me.Panel1.Controls.Add(Me.Icon)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.Panel1.Size = New System.Drawing.Size(264, 40)
        Me.Panel1.TabIndex = 5
        '
        'pnlChildren
        '
        Me.pnlChildren.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlChildren.Location = New System.Drawing.Point(8, 48)
        Me.pnlChildren.Name = "pnlChildren"
        Me.pnlChildren.Size = New System.Drawing.Size(264, 40)
        Me.pnlChildren.TabIndex = 6
        '
        'ucToolItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlChildren)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
        Me.Name = "ucToolItem"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Size = New System.Drawing.Size(280, 104)
        CType(Me.Icon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IconExpand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCanvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents picCanvas As PictureBox
    Friend WithEvents pnlNodeLevel As Panel
    Friend WithEvents Icon As PictureBox
    Friend WithEvents IconExpand As PictureBox
    Public WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents Panel1 As Panel
    Friend WithEvents pnlChildren As Panel
End Class
