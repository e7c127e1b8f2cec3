Imports System.IO

Public Class PrintTests

    ''' <summary>
    ''' 献立・工程・図面・動線のある文書を ファイル > 印刷 から既定のプリンタ（CUPS-PDF のキュー）へ印刷し、2 ページの PDF ができることを確かめる
    ''' </summary>
    <Fact>
    Public Sub PrintsBothPagesToPdfQueue()
        ' The document gets two menus, and the first of them has two staff members.
        TestHost.NewDocumentWithMenus("カレー|人参/玉葱|田中,鈴木", "サラダ|胡瓜|佐藤")
        Dim MSP As MealServicePlanner = StartUp.MSP
        Dim day As Date = MSP.KTH.HinagataInfo.MealServiceDay
        Dim kondateID As String = MSP.KTH.HinagataInfo.DT_KondateStaffs.Rows(0)("KondateID").ToString
        ' One process item for the first menu, from 8:00 to 9:00 on the service day, gives the
        ' process page something to print.
        MSP.KTH.KouteihyouItems.AddDataRow(kondateID, 0, 0, 1, "下処理", day.AddHours(8), day.AddHours(9))

        ' A plain white 400 by 300 image with a black frame serves as the floor plan.
        Dim floor As String = Path.Combine(Path.GetTempPath(), "msp_" & Guid.NewGuid.ToString("N") & ".png")
        Using bmp As New Bitmap(400, 300), gr As Graphics = Graphics.FromImage(bmp)
            gr.Clear(Color.White)
            gr.DrawRectangle(Pens.Black, 10, 10, 380, 280)
            bmp.Save(floor, Imaging.ImageFormat.Png)
        End Using
        MSP.DSZ.FloorImgSet.FilePath = floor
        MSP.DSZ.FloorImgSet.LoadImage()
        ' A flow line is started for the first ingredient, and then the three points below are
        ' added to the active line.
        MSP.DSZ.Layout.NewDousen(MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows(0)("Shokuzai_ID").ToString)
        For Each pt As PointF In {New PointF(50, 50), New PointF(300, 60), New PointF(320, 250)}
            MSP.DSZ.Dousen.AddDousenPoint(MSP.DSZ.Layout.ActiveDousenID, -1, pt)
        Next

        ' The test watches the PDF folder in the user profile, where the CUPS-PDF queue writes its
        ' files.
        Dim pdfDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' PDFs left by earlier runs are ignored because only files written at or after this time
        ' are accepted.
        Dim started As Date = Date.Now
        Dim printed As Boolean = False
        ' The timer ticks on the UI thread while the preview runs modally, and it answers windows
        ' that the test could not otherwise reach.
        Using tmr As New System.Windows.Forms.Timer() With {.Interval = 300}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                         Dim prv As frmPrintPreview = TryCast(f, frmPrintPreview)
                                         If prv IsNot Nothing Then
                                             ' The printed flag stops later ticks from clicking
                                             ' Print again before the preview has closed.
                                             If Not printed Then
                                                 printed = True
                                                 ' BeginInvoke runs Print and Close after the tick
                                                 ' handler returns, not from inside the loop over
                                                 ' open forms.
                                                 prv.BeginInvoke(Sub()
                                                                     prv.tbtnPrint.PerformClick()
                                                                     prv.Close()
                                                                 End Sub)
                                             End If
                                         ElseIf f.Modal AndAlso f.AcceptButton IsNot Nothing Then
                                             '印刷ダイアログは OK で閉じる
                                             f.AcceptButton.PerformClick()
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            ' This call blocks while the preview is shown, and the timer drives the preview to
            ' print and close.
            StartUp.FrmMain.tsmFile_Print.PerformClick()
        End Using
        Assert.True(printed)

        Dim pdf As FileInfo = Nothing
        ' The loop checks up to 60 times at 500 ms intervals, about 30 seconds, for the queue to
        ' write the file.
        For i As Integer = 1 To 60
            If Directory.Exists(pdfDir) Then
                pdf = New DirectoryInfo(pdfDir).GetFiles("*.pdf").Where(Function(x) x.LastWriteTime >= started).FirstOrDefault
            End If
            If pdf IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(pdf)
        ' The extra second gives the queue time to finish writing before the file is read.
        Threading.Thread.Sleep(1000)
        Dim content As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf.FullName))
        ' The [^s] excludes /Type /Pages, the page tree node, so only page objects are counted:
        ' two pages give 2.
        Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(content, "/Type\s*/Page[^s]").Count)
    End Sub
End Class
