<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucToolContents_ImageButton
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucToolContents_ImageButton))
        Me.btnRectangle = New System.Windows.Forms.Button()
        Me.btnEllipse = New System.Windows.Forms.Button()
        Me.btnHalfEllipseRectangle = New System.Windows.Forms.Button()
        Me.btnRoundedRectangle = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnRectangle
        '
        Me.btnRectangle.FlatAppearance.BorderSize = 0
        Me.btnRectangle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRectangle.Image = CType(resources.GetObject("btnRectangle.Image"), System.Drawing.Image)
        Me.btnRectangle.Location = New System.Drawing.Point(8, 8)
        Me.btnRectangle.Name = "btnRectangle"
        Me.btnRectangle.Size = New System.Drawing.Size(64, 48)
        Me.btnRectangle.TabIndex = 0
        Me.btnRectangle.UseVisualStyleBackColor = True
        '
        'btnEllipse
        '
        Me.btnEllipse.FlatAppearance.BorderSize = 0
        Me.btnEllipse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEllipse.Image = CType(resources.GetObject("btnEllipse.Image"), System.Drawing.Image)
        Me.btnEllipse.Location = New System.Drawing.Point(72, 8)
        Me.btnEllipse.Name = "btnEllipse"
        Me.btnEllipse.Size = New System.Drawing.Size(64, 48)
        Me.btnEllipse.TabIndex = 0
        Me.btnEllipse.UseVisualStyleBackColor = True
        '
        'btnHalfEllipseRectangle
        '
        Me.btnHalfEllipseRectangle.FlatAppearance.BorderSize = 0
        Me.btnHalfEllipseRectangle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHalfEllipseRectangle.Image = CType(resources.GetObject("btnHalfEllipseRectangle.Image"), System.Drawing.Image)
        Me.btnHalfEllipseRectangle.Location = New System.Drawing.Point(132, 8)
        Me.btnHalfEllipseRectangle.Name = "btnHalfEllipseRectangle"
        Me.btnHalfEllipseRectangle.Size = New System.Drawing.Size(64, 48)
        Me.btnHalfEllipseRectangle.TabIndex = 0
        Me.btnHalfEllipseRectangle.UseVisualStyleBackColor = True
        Me.btnHalfEllipseRectangle.Visible = False
        '
        'btnRoundedRectangle
        '
        Me.btnRoundedRectangle.FlatAppearance.BorderSize = 0
        Me.btnRoundedRectangle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoundedRectangle.Image = CType(resources.GetObject("btnRoundedRectangle.Image"), System.Drawing.Image)
        Me.btnRoundedRectangle.Location = New System.Drawing.Point(196, 8)
        Me.btnRoundedRectangle.Name = "btnRoundedRectangle"
        Me.btnRoundedRectangle.Size = New System.Drawing.Size(64, 48)
        Me.btnRoundedRectangle.TabIndex = 0
        Me.btnRoundedRectangle.UseVisualStyleBackColor = True
        Me.btnRoundedRectangle.Visible = False
        '
        'ucToolContents_ImageButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 32.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnRoundedRectangle)
        Me.Controls.Add(Me.btnHalfEllipseRectangle)
        Me.Controls.Add(Me.btnEllipse)
        Me.Controls.Add(Me.btnRectangle)
        Me.Name = "ucToolContents_ImageButton"
        Me.Size = New System.Drawing.Size(420, 64)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnRectangle As Button
    Friend WithEvents btnEllipse As Button
    Friend WithEvents btnHalfEllipseRectangle As Button
    Friend WithEvents btnRoundedRectangle As Button
End Class
