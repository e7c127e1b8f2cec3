<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucZumen_Comment
    Inherits System.Windows.Forms.UserControl

    'UserControlがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        rtbComment = New RichTextBox()
        SuspendLayout()
        ' 
        ' rtbComment
        ' 
        rtbComment.BorderStyle = BorderStyle.None
        rtbComment.Dock = DockStyle.Fill
        rtbComment.Location = New Point(0, 0)
        rtbComment.Margin = New Padding(3, 4, 3, 4)
        rtbComment.Name = "rtbComment"
        rtbComment.Size = New Size(467, 306)
        rtbComment.TabIndex = 0
        rtbComment.Text = ""
        ' 
        ' ucZumen_Comment
        ' 
        AutoScaleDimensions = New SizeF(192F, 192F)
        AutoScaleMode = AutoScaleMode.Dpi
        Controls.Add(rtbComment)
        Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point)
        Margin = New Padding(3, 4, 3, 4)
        Name = "ucZumen_Comment"
        Size = New Size(467, 306)
        ResumeLayout(False)
    End Sub

    Friend WithEvents rtbComment As RichTextBox
End Class
