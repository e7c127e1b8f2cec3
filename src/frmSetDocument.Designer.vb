<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSetDocument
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
        txtShisetsuCode = New TextBox()
        Label4 = New Label()
        Label1 = New Label()
        btnOK = New Button()
        btnCancel = New Button()
        Label2 = New Label()
        txtShisetsuName = New TextBox()
        Label3 = New Label()
        txtAuthor = New TextBox()
        dtpMealServiceDay = New DateTimePicker()
        SuspendLayout()
        ' 
        ' txtShisetsuCode
        ' 
        txtShisetsuCode.Location = New Point(160, 24)
        txtShisetsuCode.Name = "txtShisetsuCode"
        txtShisetsuCode.Size = New Size(584, 38)
        txtShisetsuCode.TabIndex = 0
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(28, 136)
        Label4.Name = "Label4"
        Label4.Size = New Size(85, 30)
        Label4.TabIndex = 8
        Label4.Text = "給食日"
        Label4.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(28, 24)
        Label1.Name = "Label1"
        Label1.Size = New Size(115, 30)
        Label1.TabIndex = 9
        Label1.Text = "施設コード"
        Label1.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' btnOK
        ' 
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(532, 268)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(128, 44)
        btnOK.TabIndex = 3
        btnOK.Text = "OK"
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(668, 268)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(128, 44)
        btnCancel.TabIndex = 4
        btnCancel.Text = "キャンセル"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(28, 80)
        Label2.Name = "Label2"
        Label2.Size = New Size(85, 30)
        Label2.TabIndex = 9
        Label2.Text = "施設名"
        Label2.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' txtShisetsuName
        ' 
        txtShisetsuName.Location = New Point(160, 80)
        txtShisetsuName.Name = "txtShisetsuName"
        txtShisetsuName.Size = New Size(584, 38)
        txtShisetsuName.TabIndex = 1
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(28, 192)
        Label3.Name = "Label3"
        Label3.Size = New Size(85, 30)
        Label3.TabIndex = 8
        Label3.Text = "作成者"
        Label3.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' txtAuthor
        ' 
        txtAuthor.Location = New Point(160, 192)
        txtAuthor.Name = "txtAuthor"
        txtAuthor.Size = New Size(296, 38)
        txtAuthor.TabIndex = 2
        ' 
        ' dtpMealServiceDay
        ' 
        dtpMealServiceDay.Location = New Point(160, 136)
        dtpMealServiceDay.Name = "dtpMealServiceDay"
        dtpMealServiceDay.Size = New Size(296, 38)
        dtpMealServiceDay.TabIndex = 10
        ' 
        ' frmSetDocument
        ' 
        AcceptButton = btnOK
        AutoScaleDimensions = New SizeF(192F, 192F)
        AutoScaleMode = AutoScaleMode.Dpi
        CancelButton = btnCancel
        ClientSize = New Size(814, 343)
        Controls.Add(dtpMealServiceDay)
        Controls.Add(btnOK)
        Controls.Add(btnCancel)
        Controls.Add(txtAuthor)
        Controls.Add(txtShisetsuName)
        Controls.Add(txtShisetsuCode)
        Controls.Add(Label3)
        Controls.Add(Label4)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Font = New Font("Meiryo UI", 9F)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(3, 4, 3, 4)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmSetDocument"
        StartPosition = FormStartPosition.CenterScreen
        Text = "ドキュメント設定"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents txtShisetsuCode As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txtShisetsuName As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtAuthor As TextBox
    Friend WithEvents dtpMealServiceDay As DateTimePicker
End Class
