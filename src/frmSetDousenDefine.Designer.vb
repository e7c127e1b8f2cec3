<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetDousenDefine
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetDousenDefine))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.dgvKondateDefine = New System.Windows.Forms.DataGridView()
        Me.Kondate_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Kondate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Kondate_LineColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Kondate_LineWidth = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Kondate_LineStyle = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Kondate_IsVisible = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dgvShokuzaiDefine = New System.Windows.Forms.DataGridView()
        Me.Shokuzai_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Shokuzai = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Shokuzai_LineColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Shokuzai_LineWidth = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Shokuzai_LineStyle = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Shokuzai_IsVisible = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Shokuzai_KondateID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.btnInputShokuzai = New System.Windows.Forms.Button()
        CType(Me.dgvKondateDefine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvShokuzaiDefine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(713, 819)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(214, 46)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(941, 819)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(214, 46)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dgvKondateDefine
        '
        Me.dgvKondateDefine.AllowUserToAddRows = False
        Me.dgvKondateDefine.AllowUserToResizeRows = False
        Me.dgvKondateDefine.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvKondateDefine.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Kondate_ID, Me.Kondate, Me.Kondate_LineColor, Me.Kondate_LineWidth, Me.Kondate_LineStyle, Me.Kondate_IsVisible})
        Me.dgvKondateDefine.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvKondateDefine.Location = New System.Drawing.Point(20, 20)
        Me.dgvKondateDefine.Name = "dgvKondateDefine"
        Me.dgvKondateDefine.RowHeadersWidth = 48
        Me.dgvKondateDefine.Size = New System.Drawing.Size(1132, 376)
        Me.dgvKondateDefine.TabIndex = 27
        '
        'Kondate_ID
        '
        Me.Kondate_ID.HeaderText = "ID"
        Me.Kondate_ID.MinimumWidth = 10
        Me.Kondate_ID.Name = "Kondate_ID"
        Me.Kondate_ID.Visible = False
        Me.Kondate_ID.Width = 200
        '
        'Kondate
        '
        Me.Kondate.HeaderText = "献立"
        Me.Kondate.MinimumWidth = 10
        Me.Kondate.Name = "Kondate"
        Me.Kondate.ReadOnly = True
        Me.Kondate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Kondate.Width = 320
        '
        'Kondate_LineColor
        '
        Me.Kondate_LineColor.HeaderText = "色"
        Me.Kondate_LineColor.MinimumWidth = 10
        Me.Kondate_LineColor.Name = "Kondate_LineColor"
        Me.Kondate_LineColor.Width = 172
        '
        'Kondate_LineWidth
        '
        Me.Kondate_LineWidth.HeaderText = "線幅"
        Me.Kondate_LineWidth.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.Kondate_LineWidth.MinimumWidth = 10
        Me.Kondate_LineWidth.Name = "Kondate_LineWidth"
        Me.Kondate_LineWidth.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Kondate_LineWidth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Kondate_LineWidth.Width = 172
        '
        'Kondate_LineStyle
        '
        Me.Kondate_LineStyle.HeaderText = "スタイル"
        Me.Kondate_LineStyle.Items.AddRange(New Object() {"実線", "破線", "二点鎖線"})
        Me.Kondate_LineStyle.MinimumWidth = 10
        Me.Kondate_LineStyle.Name = "Kondate_LineStyle"
        Me.Kondate_LineStyle.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Kondate_LineStyle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Kondate_LineStyle.Width = 172
        '
        'Kondate_IsVisible
        '
        Me.Kondate_IsVisible.HeaderText = "表示"
        Me.Kondate_IsVisible.MinimumWidth = 10
        Me.Kondate_IsVisible.Name = "Kondate_IsVisible"
        Me.Kondate_IsVisible.Width = 200
        '
        'dgvShokuzaiDefine
        '
        Me.dgvShokuzaiDefine.AllowUserToAddRows = False
        Me.dgvShokuzaiDefine.AllowUserToResizeRows = False
        Me.dgvShokuzaiDefine.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvShokuzaiDefine.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Shokuzai_ID, Me.Shokuzai, Me.Shokuzai_LineColor, Me.Shokuzai_LineWidth, Me.Shokuzai_LineStyle, Me.Shokuzai_IsVisible, Me.Shokuzai_KondateID})
        Me.dgvShokuzaiDefine.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvShokuzaiDefine.Location = New System.Drawing.Point(20, 416)
        Me.dgvShokuzaiDefine.Name = "dgvShokuzaiDefine"
        Me.dgvShokuzaiDefine.RowHeadersWidth = 48
        Me.dgvShokuzaiDefine.Size = New System.Drawing.Size(1132, 376)
        Me.dgvShokuzaiDefine.TabIndex = 28
        '
        'Shokuzai_ID
        '
        Me.Shokuzai_ID.HeaderText = "ID"
        Me.Shokuzai_ID.MinimumWidth = 10
        Me.Shokuzai_ID.Name = "Shokuzai_ID"
        Me.Shokuzai_ID.Visible = False
        Me.Shokuzai_ID.Width = 200
        '
        'Shokuzai
        '
        Me.Shokuzai.HeaderText = "食材"
        Me.Shokuzai.MinimumWidth = 10
        Me.Shokuzai.Name = "Shokuzai"
        Me.Shokuzai.ReadOnly = True
        Me.Shokuzai.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Shokuzai.Width = 320
        '
        'Shokuzai_LineColor
        '
        Me.Shokuzai_LineColor.HeaderText = "色"
        Me.Shokuzai_LineColor.MinimumWidth = 10
        Me.Shokuzai_LineColor.Name = "Shokuzai_LineColor"
        Me.Shokuzai_LineColor.Width = 172
        '
        'Shokuzai_LineWidth
        '
        Me.Shokuzai_LineWidth.HeaderText = "線幅"
        Me.Shokuzai_LineWidth.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.Shokuzai_LineWidth.MinimumWidth = 10
        Me.Shokuzai_LineWidth.Name = "Shokuzai_LineWidth"
        Me.Shokuzai_LineWidth.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Shokuzai_LineWidth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Shokuzai_LineWidth.Width = 172
        '
        'Shokuzai_LineStyle
        '
        Me.Shokuzai_LineStyle.HeaderText = "スタイル"
        Me.Shokuzai_LineStyle.Items.AddRange(New Object() {"実線", "破線", "二点鎖線"})
        Me.Shokuzai_LineStyle.MinimumWidth = 10
        Me.Shokuzai_LineStyle.Name = "Shokuzai_LineStyle"
        Me.Shokuzai_LineStyle.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Shokuzai_LineStyle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Shokuzai_LineStyle.Width = 172
        '
        'Shokuzai_IsVisible
        '
        Me.Shokuzai_IsVisible.HeaderText = "表示"
        Me.Shokuzai_IsVisible.MinimumWidth = 10
        Me.Shokuzai_IsVisible.Name = "Shokuzai_IsVisible"
        Me.Shokuzai_IsVisible.Width = 200
        '
        'Shokuzai_KondateID
        '
        Me.Shokuzai_KondateID.HeaderText = "献立ID"
        Me.Shokuzai_KondateID.MinimumWidth = 10
        Me.Shokuzai_KondateID.Name = "Shokuzai_KondateID"
        Me.Shokuzai_KondateID.ReadOnly = True
        Me.Shokuzai_KondateID.Visible = False
        Me.Shokuzai_KondateID.Width = 200
        '
        'btnInputShokuzai
        '
        Me.btnInputShokuzai.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInputShokuzai.Location = New System.Drawing.Point(20, 820)
        Me.btnInputShokuzai.Name = "btnInputShokuzai"
        Me.btnInputShokuzai.Size = New System.Drawing.Size(214, 46)
        Me.btnInputShokuzai.TabIndex = 29
        Me.btnInputShokuzai.Text = "食材一括入力"
        Me.btnInputShokuzai.UseVisualStyleBackColor = True
        Me.btnInputShokuzai.Visible = False
        '
        'frmSetDousenDefine
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 32.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1174, 889)
        Me.Controls.Add(Me.btnInputShokuzai)
        Me.Controls.Add(Me.dgvShokuzaiDefine)
        Me.Controls.Add(Me.dgvKondateDefine)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetDousenDefine"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "動線定義設定"
        CType(Me.dgvKondateDefine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvShokuzaiDefine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents dgvKondateDefine As DataGridView
    Friend WithEvents dgvShokuzaiDefine As DataGridView
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents Kondate As DataGridViewTextBoxColumn
    Friend WithEvents LineColor As DataGridViewTextBoxColumn
    Friend WithEvents LineWidth As DataGridViewComboBoxColumn
    Friend WithEvents LineStyle As DataGridViewComboBoxColumn
    Friend WithEvents ShokuzaiID As DataGridViewTextBoxColumn
    Friend WithEvents ShokuzaiLineColor As DataGridViewTextBoxColumn
    Friend WithEvents ShokuzaiLineWidth As DataGridViewComboBoxColumn
    Friend WithEvents ShokuzaiLineStyle As DataGridViewComboBoxColumn
    Friend WithEvents Kondate_ID As DataGridViewTextBoxColumn
    Friend WithEvents Kondate_LineColor As DataGridViewTextBoxColumn
    Friend WithEvents Kondate_LineWidth As DataGridViewComboBoxColumn
    Friend WithEvents Kondate_LineStyle As DataGridViewComboBoxColumn
    Friend WithEvents btnInputShokuzai As Button
    Friend WithEvents Shokuzai_ID As DataGridViewTextBoxColumn
    Friend WithEvents Shokuzai As DataGridViewTextBoxColumn
    Friend WithEvents Shokuzai_LineColor As DataGridViewTextBoxColumn
    Friend WithEvents Shokuzai_LineWidth As DataGridViewComboBoxColumn
    Friend WithEvents Shokuzai_LineStyle As DataGridViewComboBoxColumn
    Friend WithEvents Shokuzai_KondateID As DataGridViewTextBoxColumn
    Friend WithEvents IsVisible As DataGridViewCheckBoxColumn
    Friend WithEvents Kondate_IsVisible As DataGridViewCheckBoxColumn
    Friend WithEvents Shokuzai_IsVisible As DataGridViewCheckBoxColumn
End Class
