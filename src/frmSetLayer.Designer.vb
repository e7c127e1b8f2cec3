<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSetLayer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetLayer))
        dgvKondateStaff = New DataGridView()
        btnCancel = New Button()
        btnOK = New Button()
        Layer = New DataGridViewTextBoxColumn()
        Visible = New DataGridViewCheckBoxColumn()
        Column1 = New DataGridViewCheckBoxColumn()
        CType(dgvKondateStaff, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' dgvKondateStaff
        ' 
        dgvKondateStaff.AllowUserToResizeRows = False
        dgvKondateStaff.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvKondateStaff.Columns.AddRange(New DataGridViewColumn() {Layer, Visible, Column1})
        dgvKondateStaff.Location = New Point(88, 16)
        dgvKondateStaff.Name = "dgvKondateStaff"
        dgvKondateStaff.RowHeadersWidth = 48
        dgvKondateStaff.Size = New Size(972, 488)
        dgvKondateStaff.TabIndex = 20
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(776, 532)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(214, 46)
        btnCancel.TabIndex = 21
        btnCancel.Text = "キャンセル"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' btnOK
        ' 
        btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(548, 532)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(214, 46)
        btnOK.TabIndex = 22
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' Layer
        ' 
        Layer.HeaderText = "レイヤー"
        Layer.MinimumWidth = 10
        Layer.Name = "Layer"
        Layer.ReadOnly = True
        Layer.Width = 360
        ' 
        ' Visible
        ' 
        Visible.HeaderText = "表示"
        Visible.MinimumWidth = 10
        Visible.Name = "Visible"
        Visible.Width = 200
        ' 
        ' Column1
        ' 
        Column1.HeaderText = "ロック"
        Column1.MinimumWidth = 10
        Column1.Name = "Column1"
        Column1.Width = 200
        ' 
        ' frmSetLayer
        ' 
        AutoScaleDimensions = New SizeF(13F, 32F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1006, 606)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(dgvKondateStaff)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmSetLayer"
        StartPosition = FormStartPosition.CenterScreen
        Text = "レイヤー設定"
        CType(dgvKondateStaff, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub

    Friend WithEvents dgvKondateStaff As DataGridView
    Friend WithEvents Layer As DataGridViewTextBoxColumn
    Friend WithEvents Visible As DataGridViewCheckBoxColumn
    Friend WithEvents Column1 As DataGridViewCheckBoxColumn
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
End Class
