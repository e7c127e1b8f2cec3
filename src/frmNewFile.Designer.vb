<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmNewFile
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewFile))
        Me.txtShisetsuCode = New System.Windows.Forms.TextBox()
        Me.lblShisetsuCode = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblDesignDepartment = New System.Windows.Forms.Label()
        Me.lblShisetsuName = New System.Windows.Forms.Label()
        Me.txtShisetsuName = New System.Windows.Forms.TextBox()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpMealServiceDay = New System.Windows.Forms.DateTimePicker()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtShisetsuCode
        '
        Me.txtShisetsuCode.Location = New System.Drawing.Point(168, 20)
        Me.txtShisetsuCode.Name = "txtShisetsuCode"
        Me.txtShisetsuCode.Size = New System.Drawing.Size(688, 38)
        Me.txtShisetsuCode.TabIndex = 0
        '
        'lblShisetsuCode
        '
        Me.lblShisetsuCode.AutoSize = True
        Me.lblShisetsuCode.Location = New System.Drawing.Point(32, 20)
        Me.lblShisetsuCode.Name = "lblShisetsuCode"
        Me.lblShisetsuCode.Size = New System.Drawing.Size(115, 30)
        Me.lblShisetsuCode.TabIndex = 5
        Me.lblShisetsuCode.Text = "施設コード"
        Me.lblShisetsuCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(764, 360)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(132, 40)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "キャンセル"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(616, 360)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(132, 40)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'lblDesignDepartment
        '
        Me.lblDesignDepartment.AutoSize = True
        Me.lblDesignDepartment.Location = New System.Drawing.Point(32, 176)
        Me.lblDesignDepartment.Name = "lblDesignDepartment"
        Me.lblDesignDepartment.Size = New System.Drawing.Size(85, 30)
        Me.lblDesignDepartment.TabIndex = 5
        Me.lblDesignDepartment.Text = "給食日"
        Me.lblDesignDepartment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblShisetsuName
        '
        Me.lblShisetsuName.AutoSize = True
        Me.lblShisetsuName.Location = New System.Drawing.Point(32, 72)
        Me.lblShisetsuName.Name = "lblShisetsuName"
        Me.lblShisetsuName.Size = New System.Drawing.Size(85, 30)
        Me.lblShisetsuName.TabIndex = 12
        Me.lblShisetsuName.Text = "施設名"
        Me.lblShisetsuName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtShisetsuName
        '
        Me.txtShisetsuName.Location = New System.Drawing.Point(168, 72)
        Me.txtShisetsuName.Name = "txtShisetsuName"
        Me.txtShisetsuName.Size = New System.Drawing.Size(688, 38)
        Me.txtShisetsuName.TabIndex = 2
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(168, 124)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(688, 38)
        Me.txtAddress.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 124)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 30)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "住所"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpMealServiceDay
        '
        Me.dtpMealServiceDay.Location = New System.Drawing.Point(168, 176)
        Me.dtpMealServiceDay.Name = "dtpMealServiceDay"
        Me.dtpMealServiceDay.Size = New System.Drawing.Size(412, 38)
        Me.dtpMealServiceDay.TabIndex = 3
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(168, 228)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(412, 38)
        Me.txtAuthor.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 228)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 30)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "作成者"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmNewFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(922, 424)
        Me.Controls.Add(Me.dtpMealServiceDay)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.lblShisetsuName)
        Me.Controls.Add(Me.txtShisetsuName)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtShisetsuCode)
        Me.Controls.Add(Me.lblDesignDepartment)
        Me.Controls.Add(Me.lblShisetsuCode)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNewFile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "新規作成"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtShisetsuCode As TextBox
    Friend WithEvents lblShisetsuCode As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents lblDesignDepartment As Label
    Friend WithEvents lblShisetsuName As Label
    Friend WithEvents txtShisetsuName As TextBox
    Friend WithEvents txtAddress As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents dtpMealServiceDay As DateTimePicker
    Friend WithEvents txtAuthor As TextBox
    Friend WithEvents Label2 As Label
End Class
