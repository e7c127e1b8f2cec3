<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テストの開始：ライセンス確認の後ろで、プログラムの Load と同じようにモデルと画面をつなぐ
''' </summary>
Public Module TestHost

    Public Sub Start()
        ' Only the first call builds anything; every later test reuses the same model and form,
        ' which is why parallel test runs are disabled.
        If StartUp.MSP IsNot Nothing Then Return
        StartUp.FrmMain = Global.MealServicePlanner.My.MyProject.Forms.FrmMain
        StartUp.MSP = New MealServicePlanner(Nothing)
        StartUp.ucKTH_DOC = StartUp.MSP.KTH.Controls.ucDOC
        ' Each document control is given its mode and parent panel, in the same way the program's
        ' Load does it.
        StartUp.ucKTH_DOC.CurrentSystemMode = MealServicePlanner.SystemMode.KTH
        StartUp.ucKTH_DOC.Parent = StartUp.FrmMain.pnlKTH_Document
        StartUp.ucDSZ_DOC = StartUp.MSP.DSZ.Controls.ucDOC
        StartUp.ucDSZ_DOC.CurrentSystemMode = MealServicePlanner.SystemMode.DSZ
        StartUp.ucDSZ_DOC.Parent = StartUp.FrmMain.pnlDSZ_Document
        ' SetUcTools runs last, after both document controls have been placed in their panels.
        StartUp.FrmMain.SetUcTools()
    End Sub

    ''' <summary>
    ''' 新規作成し、基本情報の献立表に行（"献立|食材/食材|担当,担当"）を加えて 適用する
    ''' </summary>
    Public Sub NewDocumentWithMenus(ParamArray menus As String())
        Start()
        StartUp.MSP.IsCheckFile = False ' 前のテストの文書について保存を尋ねない
        CloseDialogsDuring(Sub() StartUp.MSP.NewFile())
        ' The grid is filled from the new document before any rows are added to it.
        StartUp.MSP.SetUcBasicInfomation()
        Dim grid As DataGridView = StartUp.FrmMain.UcBasicInformation.dgvKondateInfo
        For Each m As String In menus
            ' Each menu string must have three parts separated by |; a string with fewer parts
            ' makes the indexing below throw.
            Dim parts As String() = m.Split("|"c)
            Dim row As New DataGridViewRow
            ' CreateCells gives the row one cell for each of the grid's columns, so the cells can
            ' be addressed by column index.
            row.CreateCells(grid)
            row.Cells(grid.Columns("Kondate").Index).Value = parts(0)
            row.Cells(grid.Columns("Shokuzai").Index).Value = parts(1)
            row.Cells(grid.Columns("Staffs").Index).Value = parts(2)
            grid.Rows.Add(row)
        Next
        CloseDialogsDuring(Sub() Click(StartUp.FrmMain.UcBasicInformation.btnApply))
    End Sub

    ''' <summary>
    ''' 画面に出ていないフォームのボタンなどをクリックする（PerformClick は表示中のものにしか効かない）
    ''' </summary>
    Public Sub Click(c As Control)
        ' Calling the protected OnClick raises Click even on a control that is not shown.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' 処理の間に開いたモーダルなダイアログ（メッセージボックスなど）に一度ずつ answer で答え（既定は閉じる）、その型名を返す
    ''' </summary>
    Public Function CloseDialogsDuring(action As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        ' Forms that are already open count as known, so only dialogs opened by the action are
        ' handled.
        Dim known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        ' The ticks run on the UI thread while the action's modal loop is pumping messages.
        Using tmr As New System.Windows.Forms.Timer() With {.Interval = 200}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                         If Not known.Contains(f) AndAlso f.Modal Then
                                             seen.Add(f.GetType.Name)
                                             If answer Is Nothing Then
                                                 ' The form is not added to known here, so it is
                                                 ' closed again on every tick until it is gone, and
                                                 ' it is listed once for each of those ticks.
                                                 f.Close() '閉じるまで毎回試す
                                             Else
                                                 ' Adding the form to known makes sure answer runs
                                                 ' only once for each dialog.
                                                 known.Add(f)
                                                 answer(f)
                                             End If
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            action()
        End Using
        ' Callers count the returned type names to check how many dialogs appeared.
        Return seen
    End Function
End Module
