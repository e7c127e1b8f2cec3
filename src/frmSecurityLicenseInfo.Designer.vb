<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSecurityLicenseInfo
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnOpenLicenseFile = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnOperation = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.lblLeftTime = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblStartus = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblIssuance = New System.Windows.Forms.Label()
        Me.lblNodeID = New System.Windows.Forms.Label()
        Me.lblApplicationName = New System.Windows.Forms.Label()
        Me.lblExpirationDateDay = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnNodeID = New System.Windows.Forms.Button()
        Me.btnDeactivation = New System.Windows.Forms.Button()
        Me.GroupBox5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOpenLicenseFile
        '
        Me.btnOpenLicenseFile.Location = New System.Drawing.Point(248, 656)
        Me.btnOpenLicenseFile.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnOpenLicenseFile.Name = "btnOpenLicenseFile"
        Me.btnOpenLicenseFile.Size = New System.Drawing.Size(208, 48)
        Me.btnOpenLicenseFile.TabIndex = 1
        Me.btnOpenLicenseFile.Text = "Activation"
        Me.btnOpenLicenseFile.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnOperation
        '
        Me.btnOperation.Location = New System.Drawing.Point(952, 656)
        Me.btnOperation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnOperation.Name = "btnOperation"
        Me.btnOperation.Size = New System.Drawing.Size(200, 48)
        Me.btnOperation.TabIndex = 3
        Me.btnOperation.Text = "Start"
        Me.btnOperation.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.txtMessage)
        Me.GroupBox5.Controls.Add(Me.lblLeftTime)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.Label19)
        Me.GroupBox5.Controls.Add(Me.lblStartus)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.lblIssuance)
        Me.GroupBox5.Controls.Add(Me.lblNodeID)
        Me.GroupBox5.Controls.Add(Me.lblApplicationName)
        Me.GroupBox5.Controls.Add(Me.lblExpirationDateDay)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Location = New System.Drawing.Point(24, 104)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(1128, 528)
        Me.GroupBox5.TabIndex = 18
        Me.GroupBox5.TabStop = False
        '
        'txtMessage
        '
        Me.txtMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMessage.BackColor = System.Drawing.Color.White
        Me.txtMessage.Location = New System.Drawing.Point(24, 376)
        Me.txtMessage.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.Size = New System.Drawing.Size(1080, 128)
        Me.txtMessage.TabIndex = 0
        '
        'lblLeftTime
        '
        Me.lblLeftTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLeftTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftTime.Location = New System.Drawing.Point(280, 288)
        Me.lblLeftTime.Name = "lblLeftTime"
        Me.lblLeftTime.Size = New System.Drawing.Size(824, 40)
        Me.lblLeftTime.TabIndex = 13
        Me.lblLeftTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 192)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(233, 30)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "License Issue Date"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(181, 30)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "License Status"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 30)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "NodeID"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(141, 30)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Application"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(24, 240)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(193, 30)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Expiration Date"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStartus
        '
        Me.lblStartus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStartus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStartus.Location = New System.Drawing.Point(280, 144)
        Me.lblStartus.Name = "lblStartus"
        Me.lblStartus.Size = New System.Drawing.Size(824, 40)
        Me.lblStartus.TabIndex = 7
        Me.lblStartus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(24, 288)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(152, 30)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "Expiry Time"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIssuance
        '
        Me.lblIssuance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIssuance.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIssuance.Location = New System.Drawing.Point(280, 192)
        Me.lblIssuance.Name = "lblIssuance"
        Me.lblIssuance.Size = New System.Drawing.Size(824, 40)
        Me.lblIssuance.TabIndex = 7
        Me.lblIssuance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNodeID
        '
        Me.lblNodeID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNodeID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNodeID.Location = New System.Drawing.Point(280, 48)
        Me.lblNodeID.Name = "lblNodeID"
        Me.lblNodeID.Size = New System.Drawing.Size(824, 40)
        Me.lblNodeID.TabIndex = 7
        Me.lblNodeID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblApplicationName
        '
        Me.lblApplicationName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblApplicationName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblApplicationName.Location = New System.Drawing.Point(280, 96)
        Me.lblApplicationName.Name = "lblApplicationName"
        Me.lblApplicationName.Size = New System.Drawing.Size(824, 40)
        Me.lblApplicationName.TabIndex = 7
        Me.lblApplicationName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblExpirationDateDay
        '
        Me.lblExpirationDateDay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExpirationDateDay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExpirationDateDay.Location = New System.Drawing.Point(280, 240)
        Me.lblExpirationDateDay.Name = "lblExpirationDateDay"
        Me.lblExpirationDateDay.Size = New System.Drawing.Size(824, 40)
        Me.lblExpirationDateDay.TabIndex = 7
        Me.lblExpirationDateDay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label15.Location = New System.Drawing.Point(24, 336)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(114, 30)
        Me.Label15.TabIndex = 10
        Me.Label15.Text = "Message"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Times New Roman", 20.25!, System.Drawing.FontStyle.Bold)
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(16, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(489, 62)
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "License Information"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1174, 88)
        Me.Panel1.TabIndex = 19
        '
        'btnNodeID
        '
        Me.btnNodeID.Location = New System.Drawing.Point(24, 656)
        Me.btnNodeID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnNodeID.Name = "btnNodeID"
        Me.btnNodeID.Size = New System.Drawing.Size(208, 48)
        Me.btnNodeID.TabIndex = 2
        Me.btnNodeID.Text = "NodeID Copy"
        Me.btnNodeID.UseVisualStyleBackColor = True
        '
        'btnDeactivation
        '
        Me.btnDeactivation.Location = New System.Drawing.Point(472, 656)
        Me.btnDeactivation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnDeactivation.Name = "btnDeactivation"
        Me.btnDeactivation.Size = New System.Drawing.Size(208, 48)
        Me.btnDeactivation.TabIndex = 1
        Me.btnDeactivation.Text = "Deactivation"
        Me.btnDeactivation.UseVisualStyleBackColor = True
        '
        'frmSecurityLicenseInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1174, 729)
        Me.Controls.Add(Me.btnOperation)
        Me.Controls.Add(Me.btnNodeID)
        Me.Controls.Add(Me.btnDeactivation)
        Me.Controls.Add(Me.btnOpenLicenseFile)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSecurityLicenseInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ライセンス情報"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOpenLicenseFile As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents btnOperation As Button
    Friend WithEvents Timer1 As Timer
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents txtMessage As TextBox
    Friend WithEvents lblLeftTime As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents lblIssuance As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents lblApplicationName As Label
    Friend WithEvents lblExpirationDateDay As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblStartus As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents btnNodeID As Button
    Friend WithEvents lblNodeID As Label
    Friend WithEvents btnDeactivation As Button
End Class
