<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucKouteihyou_Document
    Inherits System.Windows.Forms.UserControl

    'UserControl は コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        timUpdate = New Windows.Forms.Timer(components)
        ContextMenuStrip1 = New ContextMenuStrip(components)
        tsmnuBringToFlont = New ToolStripMenuItem()
        tsmnuSendToBack = New ToolStripMenuItem()
        ToolStripMenuItem1 = New ToolStripSeparator()
        tsmnuCopy = New ToolStripMenuItem()
        ToolStripMenuItem2 = New ToolStripSeparator()
        tsmnuDelete = New ToolStripMenuItem()
        ContextMenuStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' ContextMenuStrip1
        ' 
        ContextMenuStrip1.ImageScalingSize = New Size(32, 32)
        ContextMenuStrip1.Items.AddRange(New ToolStripItem() {tsmnuBringToFlont, tsmnuSendToBack, ToolStripMenuItem1, tsmnuCopy, ToolStripMenuItem2, tsmnuDelete})
        ContextMenuStrip1.Name = "ContextMenuStrip1"
        ContextMenuStrip1.Size = New Size(301, 212)
        ' 
        ' tsmnuBringToFlont
        ' 
        tsmnuBringToFlont.Name = "tsmnuBringToFlont"
        tsmnuBringToFlont.Size = New Size(300, 38)
        tsmnuBringToFlont.Text = "最前面へ移動"
        tsmnuBringToFlont.Visible = False
        ' 
        ' tsmnuSendToBack
        ' 
        tsmnuSendToBack.Name = "tsmnuSendToBack"
        tsmnuSendToBack.Size = New Size(300, 38)
        tsmnuSendToBack.Text = "最背面へ移動"
        tsmnuSendToBack.Visible = False
        ' 
        ' ToolStripMenuItem1
        ' 
        ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        ToolStripMenuItem1.Size = New Size(297, 6)
        ToolStripMenuItem1.Visible = False
        ' 
        ' tsmnuCopy
        ' 
        tsmnuCopy.Name = "tsmnuCopy"
        tsmnuCopy.Size = New Size(300, 38)
        tsmnuCopy.Text = "複製"
        ' 
        ' ToolStripMenuItem2
        ' 
        ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        ToolStripMenuItem2.Size = New Size(297, 6)
        ' 
        ' tsmnuDelete
        ' 
        tsmnuDelete.Name = "tsmnuDelete"
        tsmnuDelete.Size = New Size(300, 38)
        tsmnuDelete.Text = "削除"
        ' 
        ' ucKouteihyou_Document
        ' 
        AutoScaleDimensions = New SizeF(192F, 192F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = SystemColors.Control
        ContextMenuStrip = ContextMenuStrip1
        DoubleBuffered = True
        Margin = New Padding(6, 8, 6, 8)
        Name = "ucKouteihyou_Document"
        Size = New Size(1040, 853)
        ContextMenuStrip1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents timUpdate As Timer
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents tsmnuBringToFlont As ToolStripMenuItem
    Friend WithEvents tsmnuSendToBack As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents tsmnuCopy As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents tsmnuDelete As ToolStripMenuItem
End Class
