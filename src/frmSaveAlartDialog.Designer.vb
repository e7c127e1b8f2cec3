<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSaveAlartDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaveAlartDialog))
        lblPrompt = New Label()
        btnYes = New Button()
        btnNo = New Button()
        btnCancel = New Button()
        picSystemIcon = New PictureBox()
        CType(picSystemIcon, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' lblPrompt
        ' 
        lblPrompt.Location = New Point(144, 24)
        lblPrompt.Name = "lblPrompt"
        lblPrompt.Size = New Size(560, 216)
        lblPrompt.TabIndex = 1
        lblPrompt.Text = "Prompt"
        ' 
        ' btnYes
        ' 
        btnYes.DialogResult = DialogResult.Yes
        btnYes.Location = New Point(272, 256)
        btnYes.Name = "btnYes"
        btnYes.Size = New Size(152, 48)
        btnYes.TabIndex = 2
        btnYes.Text = "保存"
        btnYes.UseVisualStyleBackColor = True
        ' 
        ' btnNo
        ' 
        btnNo.DialogResult = DialogResult.No
        btnNo.Location = New Point(432, 256)
        btnNo.Name = "btnNo"
        btnNo.Size = New Size(152, 48)
        btnNo.TabIndex = 2
        btnNo.Text = "保存しない"
        btnNo.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(592, 256)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(152, 48)
        btnCancel.TabIndex = 2
        btnCancel.Text = "キャンセル"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' picSystemIcon
        ' 
        picSystemIcon.Location = New Point(48, 24)
        picSystemIcon.Name = "picSystemIcon"
        picSystemIcon.Size = New Size(88, 80)
        picSystemIcon.TabIndex = 3
        picSystemIcon.TabStop = False
        ' 
        ' frmSaveAlartDialog
        ' 
        AcceptButton = btnYes
        AutoScaleDimensions = New SizeF(192F, 192F)
        AutoScaleMode = AutoScaleMode.Dpi
        CancelButton = btnCancel
        ClientSize = New Size(774, 329)
        Controls.Add(picSystemIcon)
        Controls.Add(btnCancel)
        Controls.Add(btnNo)
        Controls.Add(btnYes)
        Controls.Add(lblPrompt)
        Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Margin = New Padding(3, 4, 3, 4)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmSaveAlartDialog"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Title"
        CType(picSystemIcon, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Public WithEvents lblPrompt As Label
    Public WithEvents btnYes As Button
    Public WithEvents btnNo As Button
    Public WithEvents btnCancel As Button
    Public WithEvents picSystemIcon As PictureBox
End Class
