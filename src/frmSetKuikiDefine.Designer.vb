<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetKuikiDefine
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetKuikiDefine))
        btnCancel = New Button()
        btnOK = New Button()
        dgvKuikiDefine = New DataGridView()
        ID = New DataGridViewTextBoxColumn()
        Caption = New DataGridViewTextBoxColumn()
        BackColor = New DataGridViewTextBoxColumn()
        IsLegendItem = New DataGridViewCheckBoxColumn()
        ColorDialog1 = New ColorDialog()
        chkDefaultSetting = New CheckBox()
        CType(dgvKuikiDefine, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnCancel
        ' 
        btnCancel.BackColor = SystemColors.Control
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(800, 492)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(164, 46)
        btnCancel.TabIndex = 27
        btnCancel.Text = "キャンセル"
        btnCancel.UseVisualStyleBackColor = False
        ' 
        ' btnOK
        ' 
        btnOK.BackColor = SystemColors.Control
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(624, 492)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(164, 46)
        btnOK.TabIndex = 28
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = False
        ' 
        ' dgvKuikiDefine
        ' 
        dgvKuikiDefine.AllowUserToResizeRows = False
        dgvKuikiDefine.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvKuikiDefine.Columns.AddRange(New DataGridViewColumn() {ID, Caption, BackColor, IsLegendItem})
        dgvKuikiDefine.EditMode = DataGridViewEditMode.EditOnEnter
        dgvKuikiDefine.Location = New Point(16, 16)
        dgvKuikiDefine.Name = "dgvKuikiDefine"
        dgvKuikiDefine.RowHeadersWidth = 48
        dgvKuikiDefine.Size = New Size(948, 452)
        dgvKuikiDefine.TabIndex = 29
        ' 
        ' ID
        ' 
        ID.HeaderText = "ID"
        ID.MinimumWidth = 10
        ID.Name = "ID"
        ID.Visible = False
        ID.Width = 200
        ' 
        ' Caption
        ' 
        Caption.HeaderText = "区域名"
        Caption.MinimumWidth = 10
        Caption.Name = "Caption"
        Caption.Resizable = DataGridViewTriState.True
        Caption.Width = 480
        ' 
        ' BackColor
        ' 
        BackColor.HeaderText = "背景色"
        BackColor.MinimumWidth = 10
        BackColor.Name = "BackColor"
        BackColor.Width = 172
        ' 
        ' IsLegendItem
        ' 
        IsLegendItem.HeaderText = "レジェンド項目"
        IsLegendItem.MinimumWidth = 10
        IsLegendItem.Name = "IsLegendItem"
        IsLegendItem.Width = 200
        ' 
        ' chkDefaultSetting
        ' 
        chkDefaultSetting.AutoSize = True
        chkDefaultSetting.Location = New Point(16, 496)
        chkDefaultSetting.Name = "chkDefaultSetting"
        chkDefaultSetting.Size = New Size(219, 36)
        chkDefaultSetting.TabIndex = 30
        chkDefaultSetting.Text = "既定の設定にする"
        chkDefaultSetting.UseVisualStyleBackColor = True
        ' 
        ' frmSetKuikiDefine
        ' 
        AutoScaleDimensions = New SizeF(13F, 32F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = btnCancel
        ClientSize = New Size(981, 569)
        Controls.Add(chkDefaultSetting)
        Controls.Add(dgvKuikiDefine)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmSetKuikiDefine"
        StartPosition = FormStartPosition.CenterScreen
        Text = "区域定義編集"
        CType(dgvKuikiDefine, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents dgvKuikiDefine As DataGridView
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents chkDefaultSetting As CheckBox
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents Caption As DataGridViewTextBoxColumn
    Friend WithEvents BackColor As DataGridViewTextBoxColumn
    Friend WithEvents IsLegendItem As DataGridViewCheckBoxColumn
End Class
