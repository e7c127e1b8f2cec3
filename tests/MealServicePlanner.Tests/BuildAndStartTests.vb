Imports System.IO

''' <summary>
''' Each test drives the real application through TestHost and the shared instances in StartUp, and
''' resets that state itself before it starts.
''' </summary>
Public Class BuildAndStartTests

    <Fact>
    Public Sub LicenceCheckRefusesWithoutLicence()
        TestHost.Start()
        Dim sec As New Security(StartUp.MSP.IniDirectory)
        ' With no licence data in the ini folder, the date check is expected to report NG with
        ' message L01.
        sec.CheckSecurityDate()
        Assert.Equal("NG", sec.CheckStatus)
        Assert.Equal("L01", sec.MSGID)

        Using frm As New frmSecurityCheckPassword(StartUp.MSP.IniDirectory)
            ' No PWD is stored, so even this password has to be refused and the dialog must not
            ' close with OK.
            frm.txtPassword.Text = "password"
            TestHost.Click(frm.btnOK)
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub RefusedLicenceFileLeavesTheDialogOpen()
        TestHost.Start()
        ' A GUID in the file name keeps repeated runs from reusing or clashing with an earlier
        ' temp file.
        Dim lic As String = IO.Path.Combine(IO.Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N") & ".lic")
        ' The file has a header line and one line of junk, and the test expects the licence form
        ' to refuse it.
        File.WriteAllLines(lic, {"MealServicePlanner LicenseFile 12345678901234567", "x"})
        Using frm As New frmSecurityLicenseInfo(StartUp.MSP.IniDirectory)
            ' Activation：ファイルを開くダイアログで作ったファイルを選び、拒まれた知らせを閉じる
            Dim shown As List(Of String) = TestHost.CloseDialogsDuring(
                Sub() TestHost.Click(frm.btnOpenLicenseFile),
                Sub(f)
                    ' The file-open dialog is recognised by its "Open" button. Any other dialog,
                    ' such as the refusal notice, is simply closed.
                    Dim open As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Open")
                    If open Is Nothing Then
                        f.Close()
                    Else
                        ' The editable file-name box is the one control of exactly type ComboBox
                        ' with DropDown style. Single makes the test fail if the dialog has no
                        ' such box or more than one.
                        f.Controls.OfType(Of ComboBox).Single(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = lic
                        TestHost.Click(open)
                    End If
                End Sub)
            ' Exactly two dialogs must appear: the open dialog and the refusal notice.
            Assert.Equal(2, shown.Count)
            Assert.False(frm.IsDisposed)
            Assert.Equal("NG", frm.SEC.CheckStatus)
        End Using
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveThenRemovesTheTempFolder()
        TestHost.NewDocumentWithMenus("カレー|人参|田中")
        Dim frm As FrmMain = StartUp.FrmMain
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N") & ".mspf")
        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.SaveFile(path, False))
        Assert.True(Directory.Exists(StartUp.MSP.AppTempDirectory))
        ' ファイル > 終了 の Close が起こすイベントを、プロセスを終えずに順に起こす
        Dim raise = Sub(name As String, e As EventArgs) GetType(Form).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {e})
        ' The protected OnFormClosing and OnClosed methods are invoked by reflection, so the close
        ' handlers run without closing the form or ending the test process. The closing helper
        ' answers the save prompt with the named button, checks that the prompt was the only
        ' dialog, and returns whether closing was cancelled.
        Dim closing = Function(button As String) As Boolean
                          Dim e As New FormClosingEventArgs(CloseReason.UserClosing, False)
                          Dim shown As List(Of String) = TestHost.CloseDialogsDuring(Sub() raise("OnFormClosing", e), Sub(f) TestHost.Click(f.Controls.Find(button, True).Single))
                          Assert.Equal({"frmSaveAlartDialog"}, shown)
                          Return e.Cancel
                      End Function
        ' Cancel on the save prompt keeps the window open; No lets the close go ahead.
        Assert.True(closing("btnCancel"))
        Assert.False(closing("btnNo"))
        Try
            ' The temp folder must be gone after OnClosed has run.
            raise("OnClosed", EventArgs.Empty)
            Assert.False(Directory.Exists(StartUp.MSP.AppTempDirectory))
        Finally
            ' The Finally block restores the main window even when an assertion fails, so later
            ' tests can keep using the same FrmMain.
            StartUp.MSP.IsCloseMainWindow = False
            frm.WindowState = FormWindowState.Normal
        End Try
    End Sub

    <Fact>
    Public Sub VersionDialogShowsTitleAndVersion()
        TestHost.Start()
        Dim text As String = Nothing
        ' During hands over the version form once the menu click shows it, and the form is closed
        ' here so the click returns.
        KouteihyouTests.During(Of VersionInfoForm)(Sub() StartUp.FrmMain.mnuVersionInfo.PerformClick(),
                                                   Sub(f)
                                                       text = f.Controls.OfType(Of Label).Single.Text
                                                       f.Close()
                                                   End Sub)
        Dim program As Reflection.Assembly = GetType(MealServicePlanner).Assembly
        ' The expected strings come from the program assembly's own attributes, so the test holds
        ' for any title or version.
        Assert.Contains(program.GetCustomAttributes(GetType(Reflection.AssemblyTitleAttribute), False).Cast(Of Reflection.AssemblyTitleAttribute).Single.Title, text)
        Assert.Contains(program.GetName.Version.ToString, text)
    End Sub

    <Fact>
    Public Sub IniFileWritesAndReadsBack()
        ' The file sits in a new GUID folder that does not exist yet, so WriteString also has to
        ' create the folder.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N"), "T.ini")
        Dim ini As New IniFile8.IniFile(path)
        Assert.Equal("def", ini.ReadString("LIF", "SID", "def"))
        ' These three writes test three cases: a value containing "=", a new section appended at
        ' the end, and replacing a key in place while ENV is left untouched.
        ini.WriteString("LIF", "SID", "a=b")
        ini.WriteString("ENV", "COM", "c")
        ini.WriteString("LIF", "SID", "x=y")
        Assert.Equal("x=y", ini.ReadString("LIF", "SID", "def"))
        Assert.Equal("c", ini.ReadString("ENV", "COM", "def"))
        ' A key that is missing from an existing section still yields the default.
        Assert.Equal("def", ini.ReadString("LIF", "PWD", "def"))
    End Sub

    <Fact>
    Public Sub DocumentWithMenusIsSavedAndOpened()
        TestHost.NewDocumentWithMenus("カレー|人参/玉葱|田中,鈴木", "サラダ|胡瓜|佐藤")
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N") & ".mspf")
        ' Each menu string passed in becomes one row.
        Assert.Equal(2, StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs.Rows.Count)
        TestHost.CloseDialogsDuring(Sub() Assert.Equal(DialogResult.OK, StartUp.MSP.SaveFile(path, False)))
        Assert.True(File.Exists(path))

        StartUp.MSP.Initialize()
        ' Initialize empties the table, so the rows counted after opening can only have come from
        ' the saved file.
        Assert.Equal(0, StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs.Rows.Count)

        TestHost.CloseDialogsDuring(Sub() StartUp.MSP.OpenFile(path))
        Dim rows = StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs.Rows.Cast(Of DataRow).ToList
        Assert.Equal({"カレー", "サラダ"}, rows.Select(Function(r) r("Kondate").ToString))
        Assert.Equal("人参/玉葱", rows(0)("Shokuzai").ToString)
        ' Three ingredient definitions are expected: 人参 and 玉葱 from the first menu split at "/",
        ' and 胡瓜 from the second.
        Assert.Equal(3, StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows.Count)

        ' 表を書けないフォルダへの保存は、成功とせず呼び出し側へ伝える
        Dim tables As New Hashtable From {{"T", New DataTable("T")}}
        ' The target folder lies beneath an existing file, so it cannot be created, and
        ' SaveDataSet has to let the IOException reach the caller.
        Assert.ThrowsAny(Of IOException)(Sub() StartUp.MSP.SaveDataSet(IO.Path.Combine(path, "none"), tables))
    End Sub
End Class
