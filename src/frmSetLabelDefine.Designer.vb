<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetLabelDefine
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetLabelDefine))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.dgvLabelDefine = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LabelType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.LabelText = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontSize = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ForeColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BackColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LineWidth = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.LineColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.chkDefaultSetting = New System.Windows.Forms.CheckBox()
        Me.btnDeleteRow = New System.Windows.Forms.Button()
        Me.btnInsertRow = New System.Windows.Forms.Button()
        CType(Me.dgvLabelDefine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(1140, 820)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(216, 46)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(908, 820)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(216, 46)
        Me.btnOK.TabIndex = 26
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'dgvLabelDefine
        '
        Me.dgvLabelDefine.AllowUserToResizeRows = False
        Me.dgvLabelDefine.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLabelDefine.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.LabelType, Me.LabelText, Me.FontSize, Me.ForeColor, Me.BackColor, Me.LineWidth, Me.LineColor})
        Me.dgvLabelDefine.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvLabelDefine.Location = New System.Drawing.Point(16, 16)
        Me.dgvLabelDefine.Name = "dgvLabelDefine"
        Me.dgvLabelDefine.RowHeadersWidth = 48
        Me.dgvLabelDefine.Size = New System.Drawing.Size(1344, 776)
        Me.dgvLabelDefine.TabIndex = 23
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.MinimumWidth = 10
        Me.ID.Name = "ID"
        Me.ID.Visible = False
        Me.ID.Width = 200
        '
        'LabelType
        '
        Me.LabelType.HeaderText = "ラベル種別"
        Me.LabelType.Items.AddRange(New Object() {"楕円", "四角形"})
        Me.LabelType.MinimumWidth = 10
        Me.LabelType.Name = "LabelType"
        Me.LabelType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LabelType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.LabelType.Width = 176
        '
        'LabelText
        '
        Me.LabelText.HeaderText = "テキスト"
        Me.LabelText.MinimumWidth = 10
        Me.LabelText.Name = "LabelText"
        Me.LabelText.Width = 172
        '
        'FontSize
        '
        Me.FontSize.HeaderText = "文字サイズ"
        Me.FontSize.Items.AddRange(New Object() {"6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16"})
        Me.FontSize.MinimumWidth = 10
        Me.FontSize.Name = "FontSize"
        Me.FontSize.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FontSize.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.FontSize.Width = 172
        '
        'ForeColor
        '
        Me.ForeColor.HeaderText = "文字色"
        Me.ForeColor.MinimumWidth = 10
        Me.ForeColor.Name = "ForeColor"
        Me.ForeColor.Width = 172
        '
        'BackColor
        '
        Me.BackColor.HeaderText = "背景色"
        Me.BackColor.MinimumWidth = 10
        Me.BackColor.Name = "BackColor"
        Me.BackColor.Width = 172
        '
        'LineWidth
        '
        Me.LineWidth.HeaderText = "線幅"
        Me.LineWidth.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5"})
        Me.LineWidth.MinimumWidth = 10
        Me.LineWidth.Name = "LineWidth"
        Me.LineWidth.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LineWidth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.LineWidth.Width = 172
        '
        'LineColor
        '
        Me.LineColor.HeaderText = "線色"
        Me.LineColor.MinimumWidth = 10
        Me.LineColor.Name = "LineColor"
        Me.LineColor.Width = 172
        '
        'chkDefaultSetting
        '
        Me.chkDefaultSetting.AutoSize = True
        Me.chkDefaultSetting.Location = New System.Drawing.Point(664, 828)
        Me.chkDefaultSetting.Name = "chkDefaultSetting"
        Me.chkDefaultSetting.Size = New System.Drawing.Size(219, 36)
        Me.chkDefaultSetting.TabIndex = 31
        Me.chkDefaultSetting.Text = "既定の設定にする"
        Me.chkDefaultSetting.UseVisualStyleBackColor = True
        '
        'btnDeleteRow
        '
        Me.btnDeleteRow.Location = New System.Drawing.Point(220, 820)
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.btnDeleteRow.Size = New System.Drawing.Size(188, 46)
        Me.btnDeleteRow.TabIndex = 36
        Me.btnDeleteRow.Text = "行の削除"
        Me.btnDeleteRow.UseVisualStyleBackColor = True
        '
        'btnInsertRow
        '
        Me.btnInsertRow.Location = New System.Drawing.Point(16, 820)
        Me.btnInsertRow.Name = "btnInsertRow"
        Me.btnInsertRow.Size = New System.Drawing.Size(188, 46)
        Me.btnInsertRow.TabIndex = 37
        Me.btnInsertRow.Text = "行の挿入"
        Me.btnInsertRow.UseVisualStyleBackColor = True
        '
        'frmSetLabelDefine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 32.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1374, 889)
        Me.Controls.Add(Me.btnDeleteRow)
        Me.Controls.Add(Me.btnInsertRow)
        Me.Controls.Add(Me.chkDefaultSetting)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.dgvLabelDefine)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetLabelDefine"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ラベル定義編集"
        CType(Me.dgvLabelDefine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents dgvLabelDefine As DataGridView
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents LabelType As DataGridViewComboBoxColumn
    Friend WithEvents LabelText As DataGridViewTextBoxColumn
    Friend WithEvents FontSize As DataGridViewComboBoxColumn
    Friend WithEvents ForeColor As DataGridViewTextBoxColumn
    Friend WithEvents BackColor As DataGridViewTextBoxColumn
    Friend WithEvents LineWidth As DataGridViewComboBoxColumn
    Friend WithEvents LineColor As DataGridViewTextBoxColumn
    Friend WithEvents chkDefaultSetting As CheckBox
    Friend WithEvents btnDeleteRow As Button
    Friend WithEvents btnInsertRow As Button
End Class
