<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucToolContents_HinagataInfo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnCreateNew = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCreateNew
        '
        Me.btnCreateNew.Location = New System.Drawing.Point(12, 8)
        Me.btnCreateNew.Name = "btnCreateNew"
        Me.btnCreateNew.Size = New System.Drawing.Size(150, 46)
        Me.btnCreateNew.TabIndex = 1
        Me.btnCreateNew.Text = "設定"
        Me.btnCreateNew.UseVisualStyleBackColor = True
        '
        'ucToolContents_HinagataInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 32.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnCreateNew)
        Me.Name = "ucToolContents_HinagataInfo"
        Me.Size = New System.Drawing.Size(504, 62)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCreateNew As Button
End Class
