' Designer half of the main window form. The constructor builds the controls. Dispose releases the
' component container before handing off to the base Form. The WithEvents fields hold the menus,
' toolbars, coordinate text boxes, tool items, status label and tab page, so that Handles clauses
' in the rest of the partial class can attach to them by name.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The control fields below have no initializers, so they stay Nothing until this call. Any
    ''' code that touches the controls must run after it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Form release its own resources even if disposing the
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose, when disposing is True.
            ' During finalization the objects it holds may already have been collected, so it is
            ' left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods elsewhere in the class declare Handles tstb_X.TextChanged and
    ''' similar. Reassigning the field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents tstb_X As ToolStripTextBox
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents tstb_Y As ToolStripTextBox
    Friend WithEvents ToolStripLabel3 As ToolStripLabel
    Friend WithEvents tstb_R As ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents tsmFile_SaveAs As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents tsbAutoFit_DSZ As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripLabel4 As ToolStripLabel
    Friend WithEvents ToolStripTextBox1 As ToolStripTextBox
    Friend WithEvents ToolStripLabel5 As ToolStripLabel
    Friend WithEvents ToolStripTextBox2 As ToolStripTextBox
    Friend WithEvents ToolStripLabel6 As ToolStripLabel
    Friend WithEvents ToolStripTextBox3 As ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ucToolContents_HinagataInfo As ucToolContents_HinagataInfo
    Friend WithEvents UcTool_HinagataInfo As ucToolItem
    Friend WithEvents UcTool_CreateKuiki As ucToolItem
    Friend WithEvents UcTool_CreateLabel As ucToolItem
    Friend WithEvents UcTool_CreateKoutei As ucToolItem
    Friend WithEvents UcToolPrintKouteihyou As ucToolItem
    Friend WithEvents 西暦和暦ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsmFile As ToolStripMenuItem
    Friend WithEvents tsmEdit As ToolStripMenuItem
    Friend WithEvents tsmView_ As ToolStripMenuItem
    Friend WithEvents tsmView As ToolStripMenuItem
    Friend WithEvents tsmView_JapaneseDate As ToolStripMenuItem
    Friend WithEvents tsmHelp As ToolStripMenuItem
    Friend WithEvents ucToolContents_KouteiItem As ucToolContents_KouteiItem
    Friend WithEvents ucTool_EditLabelDefine As ucToolItem
    Friend WithEvents UcTool_EditKuikiDefine As ucToolItem
    Friend WithEvents tsbKTH_Pointer As ToolStripButton
    Friend WithEvents tsbKTH_Move As ToolStripButton
    Friend WithEvents tsbKTH_ZoomIn As ToolStripButton
    Friend WithEvents tsbKTH_ZoomOut As ToolStripButton
    Friend WithEvents tsslMousePointInfo As ToolStripStatusLabel
    Friend WithEvents tsbDSZ_AutoFit As ToolStripButton
    Friend WithEvents tsmFile_Print As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripSeparator
    Friend WithEvents tbpBasicInformation As TabPage
    Friend WithEvents UcBasicInformation As UcBasicInformation

    ''' <summary>
    ''' Defaults to False. It is a public field, so other code can read or change it directly.
    ''' </summary>
    Public IsLoadComplete As Boolean

End Class
