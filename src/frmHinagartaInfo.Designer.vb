<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmHinagartaInfo
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHinagartaInfo))
        btnOK = New Button()
        Label9 = New Label()
        dgvKondateStaff = New DataGridView()
        KondateID = New DataGridViewTextBoxColumn()
        Kondate = New DataGridViewTextBoxColumn()
        Shokuzai = New DataGridViewTextBoxColumn()
        Staffs = New DataGridViewTextBoxColumn()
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
        btnKondateMerge = New Button()
        CType(dgvKondateStaff, ComponentModel.ISupportInitialize).BeginInit()
        Panel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' btnOK
        ' 
        btnOK.BackColor = SystemColors.Control
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(1412, 812)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(216, 46)
        btnOK.TabIndex = 21
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = False
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(256, 732)
        Label9.Name = "Label9"
        Label9.Size = New Size(517, 32)
        Label9.TabIndex = 20
        Label9.Text = "※食材及び担当者が複数人の場合は、カンマ区切り"
        ' 
        ' dgvKondateStaff
        ' 
        dgvKondateStaff.AllowUserToResizeRows = False
        dgvKondateStaff.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvKondateStaff.Columns.AddRange(New DataGridViewColumn() {KondateID, Kondate, Shokuzai, Staffs})
        dgvKondateStaff.EditMode = DataGridViewEditMode.EditOnEnter
        dgvKondateStaff.Location = New Point(256, 204)
        dgvKondateStaff.Name = "dgvKondateStaff"
        dgvKondateStaff.RowHeadersWidth = 48
        dgvKondateStaff.Size = New Size(1608, 516)
        dgvKondateStaff.TabIndex = 19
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
        Kondate.Width = 360
        ' 
        ' Shokuzai
        ' 
        Shokuzai.HeaderText = "食材"
        Shokuzai.MinimumWidth = 10
        Shokuzai.Name = "Shokuzai"
        Shokuzai.Width = 640
        ' 
        ' Staffs
        ' 
        Staffs.HeaderText = "担当者"
        Staffs.MinimumWidth = 10
        Staffs.Name = "Staffs"
        Staffs.Width = 524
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
        Panel1.Location = New Point(256, 144)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(864, 48)
        Panel1.TabIndex = 18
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
        Label8.Text = "時刻表示間隔"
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
        dtpMealServiceDay.Location = New Point(260, 84)
        dtpMealServiceDay.Name = "dtpMealServiceDay"
        dtpMealServiceDay.Size = New Size(400, 39)
        dtpMealServiceDay.TabIndex = 17
        ' 
        ' txtTitle
        ' 
        txtTitle.Location = New Point(260, 24)
        txtTitle.Name = "txtTitle"
        txtTitle.Size = New Size(780, 39)
        txtTitle.TabIndex = 16
        ' 
        ' Label4
        ' 
        Label4.BackColor = Color.LightGray
        Label4.Location = New Point(24, 204)
        Label4.Name = "Label4"
        Label4.Size = New Size(216, 40)
        Label4.TabIndex = 15
        Label4.Text = "献立と担当者"
        Label4.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label3
        ' 
        Label3.BackColor = Color.LightGray
        Label3.Location = New Point(24, 144)
        Label3.Name = "Label3"
        Label3.Size = New Size(216, 40)
        Label3.TabIndex = 14
        Label3.Text = "作業時間"
        Label3.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label2
        ' 
        Label2.BackColor = Color.LightGray
        Label2.Location = New Point(24, 84)
        Label2.Name = "Label2"
        Label2.Size = New Size(216, 40)
        Label2.TabIndex = 13
        Label2.Text = "給食日"
        Label2.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label1
        ' 
        Label1.BackColor = Color.LightGray
        Label1.Location = New Point(24, 24)
        Label1.Name = "Label1"
        Label1.Size = New Size(216, 40)
        Label1.TabIndex = 12
        Label1.Text = "タイトル"
        Label1.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' btnCancel
        ' 
        btnCancel.BackColor = SystemColors.Control
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(1644, 812)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(216, 46)
        btnCancel.TabIndex = 21
        btnCancel.Text = "キャンセル"
        btnCancel.UseVisualStyleBackColor = False
        ' 
        ' btnKondateMerge
        ' 
        btnKondateMerge.Location = New Point(256, 808)
        btnKondateMerge.Name = "btnKondateMerge"
        btnKondateMerge.Size = New Size(280, 46)
        btnKondateMerge.TabIndex = 22
        btnKondateMerge.Text = "過去の献立"
        btnKondateMerge.UseVisualStyleBackColor = True
        ' 
        ' frmHinagartaInfo
        ' 
        AcceptButton = btnOK
        AutoScaleDimensions = New SizeF(13F, 32F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = btnCancel
        ClientSize = New Size(1894, 889)
        Controls.Add(btnKondateMerge)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(Label9)
        Controls.Add(dgvKondateStaff)
        Controls.Add(Panel1)
        Controls.Add(dtpMealServiceDay)
        Controls.Add(txtTitle)
        Controls.Add(Label4)
        Controls.Add(Label3)
        Controls.Add(Label2)
        Controls.Add(Label1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmHinagartaInfo"
        StartPosition = FormStartPosition.CenterScreen
        Text = "雛形情報"
        CType(dgvKondateStaff, ComponentModel.ISupportInitialize).EndInit()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnApply As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents dgvKondateStaff As DataGridView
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
    Friend WithEvents Button1 As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnKondateMerge As Button
    Friend WithEvents KondateID As DataGridViewTextBoxColumn
    Friend WithEvents Kondate As DataGridViewTextBoxColumn
    Friend WithEvents Shokuzai As DataGridViewTextBoxColumn
    Friend WithEvents Staffs As DataGridViewTextBoxColumn
End Class
