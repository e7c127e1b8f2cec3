<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucZumen_ContextMenu
    Inherits System.Windows.Forms.UserControl

    'UserControl 은(는) 구성 요소 목록을 지우는 데 사용하는 Dispose를 재정의합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        ContextMenu_ImageItem = New ContextMenuStrip(components)
        cmnuOpenZumen = New ToolStripMenuItem()
        ToolStripMenuItem1 = New ToolStripSeparator()
        cmnuSetFloorName = New ToolStripMenuItem()
        cmnuSetFloorInfo_Copy = New ToolStripMenuItem()
        ToolStripMenuItem2 = New ToolStripSeparator()
        cmnuFloorIsInvisible = New ToolStripMenuItem()
        cmnuDelFloor = New ToolStripMenuItem()
        ContextMenu_ImageItem.SuspendLayout()
        SuspendLayout()
        ' 
        ' ContextMenu_ImageItem
        ' 
        ContextMenu_ImageItem.ImageScalingSize = New Size(32, 32)
        ContextMenu_ImageItem.Items.AddRange(New ToolStripItem() {cmnuOpenZumen, ToolStripMenuItem1, cmnuSetFloorName, cmnuSetFloorInfo_Copy, ToolStripMenuItem2, cmnuFloorIsInvisible, cmnuDelFloor})
        ContextMenu_ImageItem.Name = "ContextMenu_ImageItem"
        ContextMenu_ImageItem.Size = New Size(288, 206)
        ' 
        ' cmnuOpenZumen
        ' 
        cmnuOpenZumen.Name = "cmnuOpenZumen"
        cmnuOpenZumen.Size = New Size(287, 38)
        cmnuOpenZumen.Text = "図面を開く"
        ' 
        ' ToolStripMenuItem1
        ' 
        ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        ToolStripMenuItem1.Size = New Size(284, 6)
        ' 
        ' cmnuSetFloorName
        ' 
        cmnuSetFloorName.Name = "cmnuSetFloorName"
        cmnuSetFloorName.Size = New Size(287, 38)
        cmnuSetFloorName.Text = "フロア名の変更"
        ' 
        ' cmnuSetFloorInfo_Copy
        ' 
        cmnuSetFloorInfo_Copy.Name = "cmnuSetFloorInfo_Copy"
        cmnuSetFloorInfo_Copy.Size = New Size(287, 38)
        cmnuSetFloorInfo_Copy.Text = "フロア情報の複製"
        ' 
        ' ToolStripMenuItem2
        ' 
        ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        ToolStripMenuItem2.Size = New Size(284, 6)
        ' 
        ' cmnuFloorIsInvisible
        ' 
        cmnuFloorIsInvisible.Name = "cmnuFloorIsInvisible"
        cmnuFloorIsInvisible.Size = New Size(287, 38)
        cmnuFloorIsInvisible.Text = "フロアを非表示にする"
        ' 
        ' cmnuDelFloor
        ' 
        cmnuDelFloor.Name = "cmnuDelFloor"
        cmnuDelFloor.Size = New Size(287, 38)
        cmnuDelFloor.Text = "フロアを削除する"
        ' 
        ' ucZumen_ContextMenu
        ' 
        AutoScaleDimensions = New SizeF(192F, 192F)
        AutoScaleMode = AutoScaleMode.Dpi
        Margin = New Padding(6, 8, 6, 8)
        Name = "ucZumen_ContextMenu"
        Size = New Size(325, 400)
        ContextMenu_ImageItem.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents ContextMenu_ImageItem As ContextMenuStrip
    Friend WithEvents cmnuSetFloorName As ToolStripMenuItem
    Friend WithEvents cmnuSetFloorInfo_Copy As ToolStripMenuItem
    Friend WithEvents cmnuOpenZumen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents cmnuDelFloor As ToolStripMenuItem
    Friend WithEvents cmnuFloorIsInvisible As ToolStripMenuItem
End Class
