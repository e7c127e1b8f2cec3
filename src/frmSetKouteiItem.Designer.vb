<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSetKouteiItem
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetKouteiItem))
        Me.txtKouteiCaption = New System.Windows.Forms.TextBox()
        Me.cmbFontSize = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtEndHour = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtStartHour = New System.Windows.Forms.TextBox()
        Me.txtEndMinute = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtStartMinute = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtKouteiCaption
        '
        Me.txtKouteiCaption.Location = New System.Drawing.Point(260, 24)
        Me.txtKouteiCaption.Multiline = True
        Me.txtKouteiCaption.Name = "txtKouteiCaption"
        Me.txtKouteiCaption.Size = New System.Drawing.Size(476, 116)
        Me.txtKouteiCaption.TabIndex = 0
        '
        'cmbFontSize
        '
        Me.cmbFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontSize.FormattingEnabled = True
        Me.cmbFontSize.Items.AddRange(New Object() {"6", "7", "8", "9", "10", "11"})
        Me.cmbFontSize.Location = New System.Drawing.Point(260, 156)
        Me.cmbFontSize.Name = "cmbFontSize"
        Me.cmbFontSize.Size = New System.Drawing.Size(212, 40)
        Me.cmbFontSize.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightGray
        Me.Label2.Location = New System.Drawing.Point(24, 156)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 40)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "文字サイズ"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightGray
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 40)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "工程内容"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(416, 372)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(150, 46)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(584, 372)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(150, 46)
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightGray
        Me.Label3.Location = New System.Drawing.Point(24, 212)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(216, 40)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "開始時間"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.txtEndHour)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.txtStartHour)
        Me.Panel1.Controls.Add(Me.txtEndMinute)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.txtStartMinute)
        Me.Panel1.Location = New System.Drawing.Point(264, 212)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(501, 48)
        Me.Panel1.TabIndex = 19
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(216, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 32)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "～"
        '
        'txtEndHour
        '
        Me.txtEndHour.Location = New System.Drawing.Point(264, 0)
        Me.txtEndHour.Name = "txtEndHour"
        Me.txtEndHour.Size = New System.Drawing.Size(88, 39)
        Me.txtEndHour.TabIndex = 6
        Me.txtEndHour.Text = "11"
        Me.txtEndHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(360, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(19, 32)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = ":"
        '
        'txtStartHour
        '
        Me.txtStartHour.Location = New System.Drawing.Point(0, 0)
        Me.txtStartHour.Name = "txtStartHour"
        Me.txtStartHour.Size = New System.Drawing.Size(88, 39)
        Me.txtStartHour.TabIndex = 6
        Me.txtStartHour.Text = "7"
        Me.txtStartHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtEndMinute
        '
        Me.txtEndMinute.Location = New System.Drawing.Point(384, 0)
        Me.txtEndMinute.Name = "txtEndMinute"
        Me.txtEndMinute.Size = New System.Drawing.Size(88, 39)
        Me.txtEndMinute.TabIndex = 6
        Me.txtEndMinute.Text = "30"
        Me.txtEndMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(96, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 32)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = ":"
        '
        'txtStartMinute
        '
        Me.txtStartMinute.Location = New System.Drawing.Point(120, 0)
        Me.txtStartMinute.Name = "txtStartMinute"
        Me.txtStartMinute.Size = New System.Drawing.Size(88, 39)
        Me.txtStartMinute.TabIndex = 6
        Me.txtStartMinute.Text = "30"
        Me.txtStartMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmSetKouteiItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 32.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(802, 449)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbFontSize)
        Me.Controls.Add(Me.txtKouteiCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetKouteiItem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "工程設定"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtKouteiCaption As TextBox
    Friend WithEvents cmbFontSize As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label6 As Label
    Friend WithEvents txtEndHour As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtStartHour As TextBox
    Friend WithEvents txtEndMinute As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtStartMinute As TextBox
End Class
