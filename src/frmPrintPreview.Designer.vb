<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintPreview
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.components = New ComponentModel.Container
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmPrintPreview))
        Me.pPreviewCtrl = New PrintPreviewControl
        Me.ToolStrip1 = New ToolStrip
        Me.ToolStripLabel1 = New ToolStripLabel
        Me.tcmbPrinter = New ToolStripComboBox
        Me.ToolStripSeparator1 = New ToolStripSeparator
        Me.ToolStripLabel2 = New ToolStripLabel
        Me.tcmbPaper = New ToolStripComboBox
        Me.ToolStripSeparator5 = New ToolStripSeparator
        Me.ToolStripLabel6 = New ToolStripLabel
        Me.tcmbLandscape = New ToolStripComboBox
        Me.ToolStripSeparator2 = New ToolStripSeparator
        Me.ToolStripLabel5 = New ToolStripLabel
        Me.tbtnPre = New ToolStripButton
        Me.ToolStripTextBox1 = New ToolStripTextBox
        Me.tbtnNext = New ToolStripButton
        Me.ToolStripSeparator6 = New ToolStripSeparator
        Me.tcmbPreveiwScale = New ToolStripComboBox
        Me.ToolStripSeparator7 = New ToolStripSeparator
        Me.tbtnConfidential = New ToolStripButton
        Me.tSeparator_Confidental = New ToolStripSeparator
        Me.tbtnPrint = New ToolStripButton
        Me.ToolStripSeparator4 = New ToolStripSeparator
        Me.pDocument = New Drawing.Printing.PrintDocument
        Me.StatusStrip1 = New StatusStrip
        Me.ImageList1 = New ImageList(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pPreviewCtrl
        '
        Me.pPreviewCtrl.Dock = DockStyle.Fill
        Me.pPreviewCtrl.Location = New Point(0, 48)
        Me.pPreviewCtrl.Margin = New Padding(3, 4, 3, 4)
        Me.pPreviewCtrl.Name = "pPreviewCtrl"
        Me.pPreviewCtrl.Size = New Size(1574, 939)
        Me.pPreviewCtrl.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.Font = New Font("Meiryo UI", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStrip1.ImageScalingSize = New Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel1, Me.tcmbPrinter, Me.ToolStripSeparator1, Me.ToolStripLabel2, Me.tcmbPaper, Me.ToolStripSeparator5, Me.ToolStripLabel6, Me.tcmbLandscape, Me.ToolStripSeparator2, Me.ToolStripLabel5, Me.tbtnPre, Me.ToolStripTextBox1, Me.tbtnNext, Me.ToolStripSeparator6, Me.tcmbPreveiwScale, Me.ToolStripSeparator7, Me.tbtnConfidential, Me.tSeparator_Confidental, Me.tbtnPrint, Me.ToolStripSeparator4})
        Me.ToolStrip1.Location = New Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New Size(1574, 48)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New Size(80, 42)
        Me.ToolStripLabel1.Text = "プリンタ"
        '
        'tcmbPrinter
        '
        Me.tcmbPrinter.DropDownStyle = ComboBoxStyle.DropDownList
        Me.tcmbPrinter.MaxDropDownItems = 25
        Me.tcmbPrinter.Name = "tcmbPrinter"
        Me.tcmbPrinter.Size = New Size(512, 48)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New Size(6, 48)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.AutoToolTip = True
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.RightToLeftAutoMirrorImage = True
        Me.ToolStripLabel2.Size = New Size(61, 42)
        Me.ToolStripLabel2.Text = "用紙"
        '
        'tcmbPaper
        '
        Me.tcmbPaper.DropDownStyle = ComboBoxStyle.DropDownList
        Me.tcmbPaper.MaxDropDownItems = 25
        Me.tcmbPaper.Name = "tcmbPaper"
        Me.tcmbPaper.Size = New Size(120, 48)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New Size(6, 48)
        '
        'ToolStripLabel6
        '
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        Me.ToolStripLabel6.Size = New Size(61, 42)
        Me.ToolStripLabel6.Text = "方向"
        '
        'tcmbLandscape
        '
        Me.tcmbLandscape.AutoToolTip = True
        Me.tcmbLandscape.DropDownStyle = ComboBoxStyle.DropDownList
        Me.tcmbLandscape.DropDownWidth = 75
        Me.tcmbLandscape.Items.AddRange(New Object() {"縦", "横"})
        Me.tcmbLandscape.MaxDropDownItems = 25
        Me.tcmbLandscape.Name = "tcmbLandscape"
        Me.tcmbLandscape.Size = New Size(75, 48)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New Size(6, 48)
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New Size(121, 42)
        Me.ToolStripLabel5.Text = "表示ページ"
        '
        'tbtnPre
        '
        Me.tbtnPre.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.tbtnPre.Image = CType(resources.GetObject("tbtnPre.Image"), Image)
        Me.tbtnPre.ImageTransparentColor = Color.Teal
        Me.tbtnPre.Name = "tbtnPre"
        Me.tbtnPre.Size = New Size(46, 42)
        Me.tbtnPre.Text = "前のページ"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.BackColor = Color.White
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.ReadOnly = True
        Me.ToolStripTextBox1.Size = New Size(46, 48)
        Me.ToolStripTextBox1.TextBoxTextAlign = HorizontalAlignment.Center
        '
        'tbtnNext
        '
        Me.tbtnNext.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.tbtnNext.Image = CType(resources.GetObject("tbtnNext.Image"), Image)
        Me.tbtnNext.ImageTransparentColor = Color.Teal
        Me.tbtnNext.Name = "tbtnNext"
        Me.tbtnNext.Size = New Size(46, 42)
        Me.tbtnNext.Text = "次のページ"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New Size(6, 48)
        '
        'tcmbPreveiwScale
        '
        Me.tcmbPreveiwScale.DropDownStyle = ComboBoxStyle.DropDownList
        Me.tcmbPreveiwScale.Items.AddRange(New Object() {"全体表示", "25%", "50%", "75%", "100%", "125%", "150%", "175%", "200%", "400%", "800%", "1600%"})
        Me.tcmbPreveiwScale.MaxDropDownItems = 25
        Me.tcmbPreveiwScale.Name = "tcmbPreveiwScale"
        Me.tcmbPreveiwScale.Size = New Size(144, 48)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New Size(6, 48)
        '
        'tbtnConfidential
        '
        Me.tbtnConfidential.Image = CType(resources.GetObject("tbtnConfidential.Image"), Image)
        Me.tbtnConfidential.ImageTransparentColor = Color.Teal
        Me.tbtnConfidential.Name = "tbtnConfidential"
        Me.tbtnConfidential.Size = New Size(121, 42)
        Me.tbtnConfidential.Text = "社外秘"
        Me.tbtnConfidential.Visible = False
        '
        'tSeparator_Confidental
        '
        Me.tSeparator_Confidental.Name = "tSeparator_Confidental"
        Me.tSeparator_Confidental.Size = New Size(6, 48)
        Me.tSeparator_Confidental.Visible = False
        '
        'tbtnPrint
        '
        Me.tbtnPrint.Image = CType(resources.GetObject("tbtnPrint.Image"), Image)
        Me.tbtnPrint.ImageTransparentColor = Color.Teal
        Me.tbtnPrint.Name = "tbtnPrint"
        Me.tbtnPrint.Size = New Size(97, 42)
        Me.tbtnPrint.Text = "印刷"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New Size(6, 48)
        '
        'pDocument
        '
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New Font("MS UI Gothic", 9.0!)
        Me.StatusStrip1.ImageScalingSize = New Size(24, 24)
        Me.StatusStrip1.Location = New Point(0, 987)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New Size(1574, 22)
        Me.StatusStrip1.TabIndex = 25
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = ColorDepth.Depth8Bit
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), ImageListStreamer)
        Me.ImageList1.TransparentColor = Color.Teal
        Me.ImageList1.Images.SetKeyName(0, "Print_Confidential")
        Me.ImageList1.Images.SetKeyName(1, "Print_Confidential_None")
        '
        'frmPrintPreview
        '
        Me.AutoScaleDimensions = New SizeF(15.0!, 30.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Size(1574, 1009)
        Me.Controls.Add(Me.pPreviewCtrl)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Font = New Font("Meiryo UI", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Me.Margin = New Padding(3, 4, 3, 4)
        Me.Name = "frmPrintPreview"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "印刷プレビュー"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pPreviewCtrl As PrintPreviewControl
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tbtnPrint As ToolStripButton
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents tcmbPrinter As ToolStripComboBox
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents tcmbPaper As ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents tbtnPre As ToolStripButton
    Friend WithEvents ToolStripTextBox1 As ToolStripTextBox
    Friend WithEvents tbtnNext As ToolStripButton
    Friend WithEvents tSeparator_Confidental As ToolStripSeparator
    Friend WithEvents pDocument As Drawing.Printing.PrintDocument
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripLabel6 As ToolStripLabel
    Friend WithEvents tcmbLandscape As ToolStripComboBox
    Friend WithEvents ToolStripLabel5 As ToolStripLabel
    Friend WithEvents tcmbPreveiwScale As ToolStripComboBox
    Public WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents tbtnConfidential As ToolStripButton
    Friend WithEvents ImageList1 As ImageList
End Class
