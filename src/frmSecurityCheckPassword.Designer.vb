<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSecurityCheckPassword
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        lblPassword = New Label()
        txtPassword = New TextBox()
        lblMessage = New Label()
        btnOK = New Button()
        btnCancel = New Button()
        SuspendLayout()
        ' 
        ' lblPassword
        ' 
        lblPassword.AutoSize = True
        lblPassword.Location = New Point(16, 20)
        lblPassword.Name = "lblPassword"
        lblPassword.Text = "Password"
        ' 
        ' txtPassword
        ' 
        txtPassword.Location = New Point(96, 16)
        txtPassword.Name = "txtPassword"
        txtPassword.PasswordChar = "*"c
        txtPassword.Size = New Size(200, 24)
        txtPassword.TabIndex = 0
        ' 
        ' lblMessage
        ' 
        lblMessage.ForeColor = Color.Red
        lblMessage.Location = New Point(16, 52)
        lblMessage.Name = "lblMessage"
        lblMessage.Size = New Size(280, 20)
        ' 
        ' btnOK
        ' 
        btnOK.Location = New Point(120, 80)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(84, 28)
        btnOK.TabIndex = 1
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(212, 80)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(84, 28)
        btnCancel.TabIndex = 2
        btnCancel.Text = "Cancel"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' frmSecurityCheckPassword
        ' 
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(314, 122)
        Controls.Add(lblPassword)
        Controls.Add(txtPassword)
        Controls.Add(lblMessage)
        Controls.Add(btnOK)
        Controls.Add(btnCancel)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmSecurityCheckPassword"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Password"
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents lblPassword As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents lblMessage As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
