<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UcBasicInformation
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Label9 = New Label()
        dgvKondateInfo = New DataGridView()
        KondateID = New DataGridViewTextBoxColumn()
        Kondate = New DataGridViewTextBoxColumn()
        Shokuzai = New DataGridViewTextBoxColumn()
        Staffs = New DataGridViewTextBoxColumn()
        IsAllergyFriendly = New DataGridViewCheckBoxColumn()
        KondateHistoryButton = New DataGridViewButtonColumn()
        ReferenceFilePath = New DataGridViewTextBoxColumn()
        Panel1 = New Panel()
        cmbTimeDisplayInterval = New ComboBox()
        Label8 = New Label()
        Label6 = New Label()
        txtEndHour = New TextBox()
        Label7 = New Label()
        txtStartHour = New TextBox()
        txtEndMinute = New TextBox()
        Label5 = New Label()
        txtStartMinute = New TextBox()
        dtpMealServiceDay = New DateTimePicker()
        txtTitle = New TextBox()
        Label4 = New Label()
        Label3 = New Label()
        Label2 = New Label()
        Label1 = New Label()
        btnCancel = New Button()
        btnApply = New Button()
        Panel2 = New Panel()
        btnDeleteRow = New Button()
        btnInsertRow = New Button()
        Panel3 = New Panel()
        Panel4 = New Panel()
        Panel5 = New Panel()
        CType(dgvKondateInfo, ComponentModel.ISupportInitialize).BeginInit()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        Panel3.SuspendLayout()
        Panel4.SuspendLayout()
        Panel5.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label9
        ' 
        Label9.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label9.AutoSize = True
        Label9.Location = New Point(8, 2)
        Label9.Name = "Label9"
        Label9.Size = New Size(571, 64)
        Label9.TabIndex = 31
        Label9.Text = "※食材及び担当者が複数人の場合は、カンマ（,）区切り" & vbCrLf & "※食材に複数の動線がある場合は、スラッシュ（/）区切り"
        ' 
        ' dgvKondateInfo
        ' 
        dgvKondateInfo.AllowUserToResizeRows = False
        dgvKondateInfo.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgvKondateInfo.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvKondateInfo.Columns.AddRange(New DataGridViewColumn() {KondateID, Kondate, Shokuzai, Staffs, IsAllergyFriendly, KondateHistoryButton, ReferenceFilePath})
        dgvKondateInfo.EditMode = DataGridViewEditMode.EditOnEnter
        dgvKondateInfo.Location = New Point(8, 4)
        dgvKondateInfo.Name = "dgvKondateInfo"
        dgvKondateInfo.RowHeadersWidth = 48
        dgvKondateInfo.Size = New Size(1608, 692)
        dgvKondateInfo.TabIndex = 30
        ' 
        ' KondateID
        ' 
        KondateID.HeaderText = "ID"
        KondateID.MinimumWidth = 10
        KondateID.Name = "KondateID"
        KondateID.Visible = False
        KondateID.Width = 200
        ' 
        ' Kondate
        ' 
        Kondate.HeaderText = "献立"
        Kondate.MinimumWidth = 10
        Kondate.Name = "Kondate"
        Kondate.Width = 320
        ' 
        ' Shokuzai
        ' 
        Shokuzai.HeaderText = "食材"
        Shokuzai.MinimumWidth = 10
        Shokuzai.Name = "Shokuzai"
        Shokuzai.Width = 544
        ' 
        ' Staffs
        ' 
        Staffs.HeaderText = "担当者"
        Staffs.MinimumWidth = 10
        Staffs.Name = "Staffs"
        Staffs.Width = 360
        ' 
        ' IsAllergyFriendly
        ' 
        IsAllergyFriendly.HeaderText = "アレルギー対応"
        IsAllergyFriendly.MinimumWidth = 10
        IsAllergyFriendly.Name = "IsAllergyFriendly"
        IsAllergyFriendly.Width = 128
        ' 
        ' KondateHistoryButton
        ' 
        KondateHistoryButton.HeaderText = "参照"
        KondateHistoryButton.MinimumWidth = 10
        KondateHistoryButton.Name = "KondateHistoryButton"
        KondateHistoryButton.Text = ".."
        KondateHistoryButton.UseColumnTextForButtonValue = True
        KondateHistoryButton.Width = 72
        ' 
        ' ReferenceFilePath
        ' 
        ReferenceFilePath.HeaderText = "参照ファイルパス"
        ReferenceFilePath.MinimumWidth = 10
        ReferenceFilePath.Name = "ReferenceFilePath"
        ReferenceFilePath.Visible = False
        ReferenceFilePath.Width = 200
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(cmbTimeDisplayInterval)
        Panel1.Controls.Add(Label8)
        Panel1.Controls.Add(Label6)
        Panel1.Controls.Add(txtEndHour)
        Panel1.Controls.Add(Label7)
        Panel1.Controls.Add(txtStartHour)
        Panel1.Controls.Add(txtEndMinute)
        Panel1.Controls.Add(Label5)
        Panel1.Controls.Add(txtStartMinute)
        Panel1.Location = New Point(8, 152)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(864, 48)
        Panel1.TabIndex = 29
        ' 
        ' cmbTimeDisplayInterval
        ' 
        cmbTimeDisplayInterval.DropDownStyle = ComboBoxStyle.DropDownList
        cmbTimeDisplayInterval.FormattingEnabled = True
        cmbTimeDisplayInterval.Items.AddRange(New Object() {"5分", "10分", "15分", "30分", "60分"})
        cmbTimeDisplayInterval.Location = New Point(668, 0)
        cmbTimeDisplayInterval.Name = "cmbTimeDisplayInterval"
        cmbTimeDisplayInterval.Size = New Size(108, 40)
        cmbTimeDisplayInterval.TabIndex = 10
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(504, 4)
        Label8.Name = "Label8"
        Label8.Size = New Size(158, 32)
        Label8.TabIndex = 9
        Label8.Text = "作業時刻間隔"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(216, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(38, 32)
        Label6.TabIndex = 8
        Label6.Text = "～"
        ' 
        ' txtEndHour
        ' 
        txtEndHour.Location = New Point(264, 0)
        txtEndHour.Name = "txtEndHour"
        txtEndHour.Size = New Size(88, 39)
        txtEndHour.TabIndex = 6
        txtEndHour.Text = "11"
        txtEndHour.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(360, 4)
        Label7.Name = "Label7"
        Label7.Size = New Size(19, 32)
        Label7.TabIndex = 7
        Label7.Text = ":"
        ' 
        ' txtStartHour
        ' 
        txtStartHour.Location = New Point(0, 0)
        txtStartHour.Name = "txtStartHour"
        txtStartHour.Size = New Size(88, 39)
        txtStartHour.TabIndex = 6
        txtStartHour.Text = "7"
        txtStartHour.TextAlign = HorizontalAlignment.Center
        ' 
        ' txtEndMinute
        ' 
        txtEndMinute.Location = New Point(384, 0)
        txtEndMinute.Name = "txtEndMinute"
        txtEndMinute.Size = New Size(88, 39)
        txtEndMinute.TabIndex = 6
        txtEndMinute.Text = "30"
        txtEndMinute.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(96, 4)
        Label5.Name = "Label5"
        Label5.Size = New Size(19, 32)
        Label5.TabIndex = 7
        Label5.Text = ":"
        ' 
        ' txtStartMinute
        ' 
        txtStartMinute.Location = New Point(120, 0)
        txtStartMinute.Name = "txtStartMinute"
        txtStartMinute.Size = New Size(88, 39)
        txtStartMinute.TabIndex = 6
        txtStartMinute.Text = "30"
        txtStartMinute.TextAlign = HorizontalAlignment.Center
        ' 
        ' dtpMealServiceDay
        ' 
        dtpMealServiceDay.Location = New Point(12, 92)
        dtpMealServiceDay.Name = "dtpMealServiceDay"
        dtpMealServiceDay.Size = New Size(400, 39)
        dtpMealServiceDay.TabIndex = 28
        ' 
        ' txtTitle
        ' 
        txtTitle.Location = New Point(12, 32)
        txtTitle.Name = "txtTitle"
        txtTitle.Size = New Size(780, 39)
        txtTitle.TabIndex = 27
        ' 
        ' Label4
        ' 
        Label4.BackColor = Color.LightGray
        Label4.Location = New Point(24, 208)
        Label4.Name = "Label4"
        Label4.Size = New Size(168, 40)
        Label4.TabIndex = 26
        Label4.Text = "献立情報"
        Label4.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label3
        ' 
        Label3.BackColor = Color.LightGray
        Label3.Location = New Point(24, 148)
        Label3.Name = "Label3"
        Label3.Size = New Size(168, 40)
        Label3.TabIndex = 25
        Label3.Text = "作業時間"
        Label3.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label2
        ' 
        Label2.BackColor = Color.LightGray
        Label2.Location = New Point(24, 88)
        Label2.Name = "Label2"
        Label2.Size = New Size(168, 40)
        Label2.TabIndex = 24
        Label2.Text = "給食日"
        Label2.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label1
        ' 
        Label1.BackColor = Color.LightGray
        Label1.Location = New Point(24, 28)
        Label1.Name = "Label1"
        Label1.Size = New Size(168, 40)
        Label1.TabIndex = 23
        Label1.Text = "タイトル"
        Label1.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnCancel.BackColor = SystemColors.Control
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(1396, 84)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(216, 46)
        btnCancel.TabIndex = 33
        btnCancel.Text = "キャンセル"
        btnCancel.UseVisualStyleBackColor = False
        ' 
        ' btnApply
        ' 
        btnApply.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnApply.BackColor = SystemColors.Control
        btnApply.DialogResult = DialogResult.OK
        btnApply.Location = New Point(1164, 84)
        btnApply.Name = "btnApply"
        btnApply.Size = New Size(216, 46)
        btnApply.TabIndex = 34
        btnApply.Text = "適用する"
        btnApply.UseVisualStyleBackColor = False
        ' 
        ' Panel2
        ' 
        Panel2.Controls.Add(btnDeleteRow)
        Panel2.Controls.Add(btnInsertRow)
        Panel2.Controls.Add(btnApply)
        Panel2.Controls.Add(Label9)
        Panel2.Controls.Add(btnCancel)
        Panel2.Dock = DockStyle.Bottom
        Panel2.Location = New Point(200, 906)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(1687, 256)
        Panel2.TabIndex = 35
        ' 
        ' btnDeleteRow
        ' 
        btnDeleteRow.Location = New Point(212, 92)
        btnDeleteRow.Name = "btnDeleteRow"
        btnDeleteRow.Size = New Size(188, 46)
        btnDeleteRow.TabIndex = 35
        btnDeleteRow.Text = "行の削除"
        btnDeleteRow.UseVisualStyleBackColor = True
        ' 
        ' btnInsertRow
        ' 
        btnInsertRow.Location = New Point(8, 92)
        btnInsertRow.Name = "btnInsertRow"
        btnInsertRow.Size = New Size(188, 46)
        btnInsertRow.TabIndex = 35
        btnInsertRow.Text = "行の挿入"
        btnInsertRow.UseVisualStyleBackColor = True
        ' 
        ' Panel3
        ' 
        Panel3.Controls.Add(Label4)
        Panel3.Controls.Add(Label3)
        Panel3.Controls.Add(Label2)
        Panel3.Controls.Add(Label1)
        Panel3.Dock = DockStyle.Left
        Panel3.Location = New Point(0, 0)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(200, 1162)
        Panel3.TabIndex = 36
        ' 
        ' Panel4
        ' 
        Panel4.Controls.Add(Panel1)
        Panel4.Controls.Add(dtpMealServiceDay)
        Panel4.Controls.Add(txtTitle)
        Panel4.Dock = DockStyle.Top
        Panel4.Location = New Point(200, 0)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(1687, 204)
        Panel4.TabIndex = 37
        ' 
        ' Panel5
        ' 
        Panel5.Controls.Add(dgvKondateInfo)
        Panel5.Dock = DockStyle.Fill
        Panel5.Location = New Point(200, 204)
        Panel5.Name = "Panel5"
        Panel5.Size = New Size(1687, 702)
        Panel5.TabIndex = 38
        ' 
        ' UcBasicInformation
        ' 
        AutoScaleDimensions = New SizeF(192F, 192F)
        AutoScaleMode = AutoScaleMode.Dpi
        AutoScroll = True
        BackColor = SystemColors.ButtonHighlight
        Controls.Add(Panel5)
        Controls.Add(Panel2)
        Controls.Add(Panel4)
        Controls.Add(Panel3)
        Name = "UcBasicInformation"
        Size = New Size(1887, 1162)
        CType(dgvKondateInfo, ComponentModel.ISupportInitialize).EndInit()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        Panel3.ResumeLayout(False)
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        Panel5.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents Label9 As Label
    Friend WithEvents dgvKondateInfo As DataGridView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents cmbTimeDisplayInterval As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtEndHour As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtStartHour As TextBox
    Friend WithEvents txtEndMinute As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtStartMinute As TextBox
    Friend WithEvents dtpMealServiceDay As DateTimePicker
    Friend WithEvents txtTitle As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnApply As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents btnDeleteRow As Button
    Friend WithEvents btnInsertRow As Button
    Friend WithEvents KondateID As DataGridViewTextBoxColumn
    Friend WithEvents Kondate As DataGridViewTextBoxColumn
    Friend WithEvents Shokuzai As DataGridViewTextBoxColumn
    Friend WithEvents Staffs As DataGridViewTextBoxColumn
    Friend WithEvents IsAllergyFriendly As DataGridViewCheckBoxColumn
    Friend WithEvents KondateHistoryButton As DataGridViewButtonColumn
    Friend WithEvents ReferenceFilePath As DataGridViewTextBoxColumn
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Panel5 As Panel
End Class
