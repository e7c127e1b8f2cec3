<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmKondateHistory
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKondateHistory))
        txtKondateFilter = New TextBox()
        Label1 = New Label()
        DGV = New DataGridView()
        btnApplayKondate = New Button()
        cmbReferenceType = New ComboBox()
        CType(DGV, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' txtKondateFilter
        ' 
        txtKondateFilter.Location = New Point(140, 32)
        txtKondateFilter.Name = "txtKondateFilter"
        txtKondateFilter.Size = New Size(848, 39)
        txtKondateFilter.TabIndex = 0
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(32, 36)
        Label1.Name = "Label1"
        Label1.Size = New Size(86, 32)
        Label1.TabIndex = 1
        Label1.Text = "献立名"
        ' 
        ' DGV
        ' 
        DGV.AllowUserToAddRows = False
        DGV.AllowUserToDeleteRows = False
        DGV.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        DGV.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DGV.EditMode = DataGridViewEditMode.EditOnEnter
        DGV.Location = New Point(20, 88)
        DGV.Name = "DGV"
        DGV.RowHeadersWidth = 82
        DGV.Size = New Size(1361, 376)
        DGV.TabIndex = 2
        ' 
        ' btnApplayKondate
        ' 
        btnApplayKondate.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnApplayKondate.Location = New Point(1065, 484)
        btnApplayKondate.Name = "btnApplayKondate"
        btnApplayKondate.Size = New Size(318, 46)
        btnApplayKondate.TabIndex = 3
        btnApplayKondate.Text = "献立情報に適用"
        btnApplayKondate.UseVisualStyleBackColor = True
        ' 
        ' cmbReferenceType
        ' 
        cmbReferenceType.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        cmbReferenceType.DropDownStyle = ComboBoxStyle.DropDownList
        cmbReferenceType.FormattingEnabled = True
        cmbReferenceType.Items.AddRange(New Object() {"ファイルから献立に関する工程表、動線図の情報を参照する", "献立、食材、担当者の情報のみ"})
        cmbReferenceType.Location = New Point(20, 488)
        cmbReferenceType.Name = "cmbReferenceType"
        cmbReferenceType.Size = New Size(976, 40)
        cmbReferenceType.TabIndex = 4
        ' 
        ' frmKondateHistory
        ' 
        AutoScaleDimensions = New SizeF(13F, 32F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1414, 557)
        Controls.Add(cmbReferenceType)
        Controls.Add(btnApplayKondate)
        Controls.Add(DGV)
        Controls.Add(Label1)
        Controls.Add(txtKondateFilter)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmKondateHistory"
        StartPosition = FormStartPosition.CenterScreen
        Text = "過去の献立情報"
        CType(DGV, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents txtKondateFilter As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents DGV As DataGridView
    Friend WithEvents btnApplayKondate As Button
    Friend WithEvents cmbReferenceType As ComboBox
End Class
