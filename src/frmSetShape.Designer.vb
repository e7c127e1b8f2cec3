<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetShape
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetShape))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbFontSize = New System.Windows.Forms.ComboBox()
        Me.txtShapeCaption = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.picFontColor = New System.Windows.Forms.PictureBox()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.cmbBorderLinewidth = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.picBorderColor = New System.Windows.Forms.PictureBox()
        Me.picBackgroundColor = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtW_mm = New System.Windows.Forms.TextBox()
        Me.txtH_mm = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        CType(Me.picFontColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBorderColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBackgroundColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightGray
        Me.Label2.Location = New System.Drawing.Point(20, 372)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 40)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "文字サイズ"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightGray
        Me.Label1.Location = New System.Drawing.Point(20, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 40)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "テキスト"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbFontSize
        '
        Me.cmbFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontSize.FormattingEnabled = True
        Me.cmbFontSize.Items.AddRange(New Object() {"6", "7", "8", "9", "10", "11", "12", "14", "16", "18", "20"})
        Me.cmbFontSize.Location = New System.Drawing.Point(256, 372)
        Me.cmbFontSize.Name = "cmbFontSize"
        Me.cmbFontSize.Size = New System.Drawing.Size(212, 40)
        Me.cmbFontSize.TabIndex = 17
        '
        'txtShapeCaption
        '
        Me.txtShapeCaption.Location = New System.Drawing.Point(256, 24)
        Me.txtShapeCaption.Multiline = True
        Me.txtShapeCaption.Name = "txtShapeCaption"
        Me.txtShapeCaption.Size = New System.Drawing.Size(684, 332)
        Me.txtShapeCaption.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightGray
        Me.Label3.Location = New System.Drawing.Point(20, 424)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(216, 40)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "文字色"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picFontColor
        '
        Me.picFontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFontColor.Location = New System.Drawing.Point(256, 424)
        Me.picFontColor.Name = "picFontColor"
        Me.picFontColor.Size = New System.Drawing.Size(212, 40)
        Me.picFontColor.TabIndex = 22
        Me.picFontColor.TabStop = False
        '
        'cmbBorderLinewidth
        '
        Me.cmbBorderLinewidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderLinewidth.FormattingEnabled = True
        Me.cmbBorderLinewidth.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5"})
        Me.cmbBorderLinewidth.Location = New System.Drawing.Point(728, 488)
        Me.cmbBorderLinewidth.Name = "cmbBorderLinewidth"
        Me.cmbBorderLinewidth.Size = New System.Drawing.Size(212, 40)
        Me.cmbBorderLinewidth.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightGray
        Me.Label4.Location = New System.Drawing.Point(492, 488)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(216, 40)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "線幅"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightGray
        Me.Label5.Location = New System.Drawing.Point(492, 540)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(216, 40)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "線色"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picBorderColor
        '
        Me.picBorderColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBorderColor.Location = New System.Drawing.Point(728, 540)
        Me.picBorderColor.Name = "picBorderColor"
        Me.picBorderColor.Size = New System.Drawing.Size(212, 40)
        Me.picBorderColor.TabIndex = 22
        Me.picBorderColor.TabStop = False
        '
        'picBackgroundColor
        '
        Me.picBackgroundColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBackgroundColor.Location = New System.Drawing.Point(728, 428)
        Me.picBackgroundColor.Name = "picBackgroundColor"
        Me.picBackgroundColor.Size = New System.Drawing.Size(212, 40)
        Me.picBackgroundColor.TabIndex = 24
        Me.picBackgroundColor.TabStop = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.LightGray
        Me.Label6.Location = New System.Drawing.Point(492, 428)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(216, 40)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "背景色"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.LightGray
        Me.Label7.Location = New System.Drawing.Point(20, 488)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(216, 40)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "横幅（mm）"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightGray
        Me.Label8.Location = New System.Drawing.Point(20, 540)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(216, 40)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "縦幅（mm）"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtW_mm
        '
        Me.txtW_mm.Location = New System.Drawing.Point(256, 488)
        Me.txtW_mm.Multiline = True
        Me.txtW_mm.Name = "txtW_mm"
        Me.txtW_mm.Size = New System.Drawing.Size(212, 40)
        Me.txtW_mm.TabIndex = 25
        '
        'txtH_mm
        '
        Me.txtH_mm.Location = New System.Drawing.Point(256, 540)
        Me.txtH_mm.Multiline = True
        Me.txtH_mm.Name = "txtH_mm"
        Me.txtH_mm.Size = New System.Drawing.Size(212, 40)
        Me.txtH_mm.TabIndex = 25
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(796, 620)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(150, 46)
        Me.btnCancel.TabIndex = 26
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(628, 620)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(150, 46)
        Me.btnOK.TabIndex = 27
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmSetShape
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 32.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(998, 697)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtH_mm)
        Me.Controls.Add(Me.txtW_mm)
        Me.Controls.Add(Me.picBackgroundColor)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.picBorderColor)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.picFontColor)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbBorderLinewidth)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbFontSize)
        Me.Controls.Add(Me.txtShapeCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetShape"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "図形設定"
        CType(Me.picFontColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBorderColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBackgroundColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbFontSize As ComboBox
    Friend WithEvents txtShapeCaption As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents picFontColor As PictureBox
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents cmbBorderLinewidth As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents picBorderColor As PictureBox
    Friend WithEvents picBackgroundColor As PictureBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents txtW_mm As TextBox
    Friend WithEvents txtH_mm As TextBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
End Class
