<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucToolContents_OpenFloorImage
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        btnOpenFileDialog = New Button()
        OpenFileDialog1 = New OpenFileDialog()
        SuspendLayout()
        ' btnOpenFileDialog
        btnOpenFileDialog.Location = New Point(12, 8)
        btnOpenFileDialog.Name = "btnOpenFileDialog"
        btnOpenFileDialog.Size = New Size(150, 46)
        btnOpenFileDialog.TabIndex = 0
        btnOpenFileDialog.Text = "図面を開く"
        btnOpenFileDialog.UseVisualStyleBackColor = True
        ' OpenFileDialog1
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' ucToolContents_OpenFloorImage
        AutoScaleDimensions = New SizeF(13F, 32F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(btnOpenFileDialog)
        Name = "ucToolContents_OpenFloorImage"
        Size = New Size(578, 62)
        ResumeLayout(False)
    End Sub

    Friend WithEvents btnOpenFileDialog As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog

End Class
