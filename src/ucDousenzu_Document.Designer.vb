<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDousenzu_Document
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
        Me.timUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmnuBringToFlont = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmnuSendToBack = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'timUpdate
        '
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmnuBringToFlont, Me.tsmnuSendToBack, Me.ToolStripMenuItem1, Me.tsmnuCopy, Me.ToolStripMenuItem2, Me.tsmnuDelete})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(301, 212)
        '
        'tsmnuBringToFlont
        '
        Me.tsmnuBringToFlont.Name = "tsmnuBringToFlont"
        Me.tsmnuBringToFlont.Size = New System.Drawing.Size(300, 38)
        Me.tsmnuBringToFlont.Text = "最前面へ移動"
        '
        'tsmnuSendToBack
        '
        Me.tsmnuSendToBack.Name = "tsmnuSendToBack"
        Me.tsmnuSendToBack.Size = New System.Drawing.Size(300, 38)
        Me.tsmnuSendToBack.Text = "最背面へ移動"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(297, 6)
        '
        'tsmnuCopy
        '
        Me.tsmnuCopy.Name = "tsmnuCopy"
        Me.tsmnuCopy.Size = New System.Drawing.Size(300, 38)
        Me.tsmnuCopy.Text = "複製"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(297, 6)
        '
        'tsmnuDelete
        '
        Me.tsmnuDelete.Name = "tsmnuDelete"
        Me.tsmnuDelete.Size = New System.Drawing.Size(300, 38)
        Me.tsmnuDelete.Text = "削除"
        '
        'ucDousenzu_Document
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.Name = "ucDousenzu_Document"
        Me.Size = New System.Drawing.Size(1040, 853)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents timUpdate As Timer
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents tsmnuBringToFlont As ToolStripMenuItem
    Friend WithEvents tsmnuSendToBack As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents 複製ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsmnuCopy As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents tsmnuDelete As ToolStripMenuItem
End Class
