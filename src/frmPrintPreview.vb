''' <summary>
''' Shows a print preview of the Print_Base object in PrintItem and prints it, letting the user pick
''' printer, paper, orientation, zoom and a confidential mark from toolbar controls. Each setting
''' change ends in InvalidatePreview, which resets PrintItem to its first page, folds the
''' orientation into the paper dimensions and makes the preview control re-render pDocument. Preview
''' and printing both go through the PrintPage handler, which scales to the page size, hands sizes
''' and margins to PrintItem, paints one page and advances PrintItem.PageIndex until PageIndex_End
''' is passed. The print button narrows PageIndex_Start and PageIndex_End to the chosen range for
''' one Print call, then restores the full range for the preview.
''' </summary>
Public Class frmPrintPreview


    ''' <summary>
    ''' Must be assigned before the form loads, since Load reads its page count and confidential
    ''' flag; it also carries the page index and range that PrintPage advances.
    ''' </summary>
    Public PrintItem As Print_Base

    Private Sub frmPrintPreview_Load(sender As Object, e As EventArgs) Handles Me.Load
        'プリンタ、用紙種類コンボボックス設定
        SetPriterNames()
        SetPaperNames()
        tcmbLandscape.Text = "横"
        tcmbPreveiwScale.Text = "全体表示"
        SetConfidential(PrintItem.IsConfidential)

        ' Landscape starts true to match the 横 text set above; InvalidatePreview then turns it
        ' into swapped paper dimensions.
        pDocument.DefaultPageSettings.Landscape = True
        pDocument.PrinterSettings.FromPage = 1
        pDocument.PrinterSettings.ToPage = PrintItem.PageCount

        pPreviewCtrl.Document = pDocument

        'プレビュー更新
        InvalidatePreview()

    End Sub

    Private Sub SetConfidential(ByVal IsConfidential As Boolean)
        If IsConfidential Then
            tbtnConfidential.Image = ImageList1.Images.Item("Print_Confidential")
        Else
            tbtnConfidential.Image = ImageList1.Images.Item("Print_Confidential_None")
        End If
    End Sub

    Private Sub SetPriterNames()
        'プリンタ名コンボボックス設定
        Dim pSetting As New Printing.PageSettings

        tcmbPrinter.Items.Clear()

        ' A fresh PageSettings carries the default printer's settings, so its PrinterName marks
        ' which installed printer to preselect.
        For Each sPrinter As String In Printing.PrinterSettings.InstalledPrinters
            tcmbPrinter.Items.Add(sPrinter)
            'タイトルをデフォルトのプリンタ名に設定
            If sPrinter = pSetting.PrinterSettings.PrinterName Then
                tcmbPrinter.Text = sPrinter
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps each listed paper name to its index in pDocument.PrinterSettings.PaperSizes, so a name
    ''' picked in tcmbPaper can be turned back into the printer's PaperSize.
    ''' </summary>
    Private hsPaperIndex As Hashtable
    Private Sub SetPaperNames()

        ' Rebuilt on every call, because changing the printer changes the paper list.
        If IsNothing(hsPaperIndex) Then
            hsPaperIndex = New Hashtable
        Else
            hsPaperIndex.Clear()
        End If

        '用紙名コンボボックス設定
        tcmbPaper.Items.Clear()
        Dim p As Integer
        For Each pSize As Printing.PaperSize In pDocument.PrinterSettings.PaperSizes
            ' Sizes with a zero side are left out of the list.
            If pSize.Height <> 0 AndAlso pSize.Width <> 0 Then
                ' A paper name the printer reports twice is listed once, mapped to its first entry.
                If Not hsPaperIndex.ContainsKey(pSize.PaperName) Then
                    hsPaperIndex.Add(pSize.PaperName, p)
                    tcmbPaper.Items.Add(pSize.PaperName)
                End If
            End If
            ' p counts every entry, skipped ones included, so stored indexes match the collection:
            ' for entries [0x0 custom, A, B], A maps to 1 and B to 2.
            p += 1
        Next

        ' tcmbPaper is not focused here, so setting its Text does not make its
        ' SelectedIndexChanged handler reapply the paper.
        tcmbPaper.Text = pDocument.DefaultPageSettings.PaperSize.PaperName

    End Sub

    ''' <summary>
    ''' プレビュー再描画
    ''' </summary>
    Public Sub InvalidatePreview()
        '初期ページに戻す
        PrintItem.PageIndex = 0

        '用紙の向きを設定
        If tcmbLandscape.Text = "横" Then
            ' Bounds follow Landscape, so toggling it flips which side is longer; e.g. choosing 縦
            ' after a landscape layout (paper stored as 1100 by 850, Landscape false) gives width
            ' above height, so Landscape becomes true and the block below swaps the paper back to
            ' 850 by 1100.
            If pDocument.DefaultPageSettings.Bounds.Width < pDocument.DefaultPageSettings.Bounds.Height Then
                pDocument.DefaultPageSettings.Landscape = Not pDocument.DefaultPageSettings.Landscape
            End If
        Else
            If pDocument.DefaultPageSettings.Bounds.Width > pDocument.DefaultPageSettings.Bounds.Height Then
                pDocument.DefaultPageSettings.Landscape = Not pDocument.DefaultPageSettings.Landscape
            End If
        End If
        'Mono はプレビューと印刷で Landscape を見ずに用紙の幅・高さのまま描くため、横向きは幅と高さを入れ替えた用紙で表す
        With pDocument.DefaultPageSettings
            ' After this block Landscape is always false and the paper's own width and height
            ' carry the orientation, which is why the checks above compare Bounds instead of
            ' reading Landscape.
            If .Landscape Then
                .PaperSize = New Printing.PaperSize(.PaperSize.PaperName, .PaperSize.Height, .PaperSize.Width)
                .Landscape = False
            End If
        End With

        'プレビュー更新
        pPreviewCtrl.InvalidatePreview()
    End Sub

    Private Sub tbtnPrint_Click(sender As Object, e As EventArgs) Handles tbtnPrint.Click

        Using dlg As New PrintDialog

            'Controlからドキュメント情報を取得
            dlg.Document = pPreviewCtrl.Document
            'ダイアログのプロパティ設定
            dlg.AllowPrintToFile = False
            ' Current page and selection both print the page shown at the top of the preview.
            dlg.AllowCurrentPage = True
            dlg.AllowSelection = True
            dlg.AllowSomePages = True
            dlg.PrinterSettings.MinimumPage = 1
            ' Dialog page numbers are 1-based; the Select below turns them into 0-based PrintItem
            ' indexes.
            dlg.PrinterSettings.MaximumPage = PrintItem.PageCount
            dlg.PrinterSettings.FromPage = dlg.PrinterSettings.MinimumPage
            dlg.PrinterSettings.ToPage = dlg.PrinterSettings.MaximumPage

            If dlg.ShowDialog(Me) = DialogResult.OK Then
                PrintItem.PrintRange = dlg.PrinterSettings.PrintRange
                Select Case dlg.PrinterSettings.PrintRange
                    Case Printing.PrintRange.AllPages
                        'すべての印刷
                        PrintItem.PageIndex = 0
                        PrintItem.PageIndex_Start = 0
                        PrintItem.PageIndex_End = PrintItem.PageCount - 1

                    Case Printing.PrintRange.CurrentPage
                        'プレビュー上で表示されているページを印刷
                        PrintItem.PageIndex = pPreviewCtrl.StartPage
                        PrintItem.PageIndex_Start = PrintItem.PageIndex
                        PrintItem.PageIndex_End = PrintItem.PageIndex

                    Case Printing.PrintRange.Selection
                        PrintItem.PageIndex = pPreviewCtrl.StartPage
                        PrintItem.PageIndex_Start = PrintItem.PageIndex
                        PrintItem.PageIndex_End = PrintItem.PageIndex

                    Case Printing.PrintRange.SomePages
                        '指定したページを印刷
                        PrintItem.PageIndex = dlg.PrinterSettings.FromPage - 1
                        PrintItem.PageIndex_Start = dlg.Document.PrinterSettings.FromPage - 1
                        PrintItem.PageIndex_End = dlg.Document.PrinterSettings.ToPage - 1

                End Select

                ' Printing runs the same PrintPage handler as the preview, with IsPreview false.
                ' プレビューが差し替えたままの PrintController（Mono）をプリンタ用に戻す
                dlg.Document.PrintController = New PrintControllerWithStatusDialog(New Printing.StandardPrintController)
                ' Print returns only after PrintPage reports no more pages, so the range reset
                ' below follows the whole job.
                dlg.Document.Print()

                ' The preview shows the whole document again after printing a range.
                PrintItem.PageIndex_Start = 0
                PrintItem.PageIndex_End = PrintItem.PageCount - 1

            End If
        End Using

    End Sub

    ''' <summary>
    ''' Runs once per page for the preview control and for Print alike; PrintItem receives the
    ''' sizes, scale and preview flag before each Paint.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles pDocument.PrintPage

        '倍率を設定
        Dim SizeRate As Single = (e.PageBounds.Width + e.PageBounds.Height) / 2
        Dim StandRate As Single = 0.8
        Dim Currentrate As Single = SizeRate / 998
        Dim PrintScale As Single = StandRate * Currentrate

        Dim pMargin As Single = 38.1 * Currentrate
        ' Margins holds integers, so the Single margin is rounded on assignment.
        pDocument.DefaultPageSettings.Margins.Left = pMargin
        pDocument.DefaultPageSettings.Margins.Top = pMargin
        pDocument.DefaultPageSettings.Margins.Right = pMargin
        pDocument.DefaultPageSettings.Margins.Bottom = pMargin * 2

        ' A printer's Graphics origin sits at the corner of the printable area, so shifting by the
        ' hard margins moves the origin to the paper corner, as in the preview.
        If pDocument.PrintController.IsPreview = False Then
            e.Graphics.TranslateTransform(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY)
            PrintItem.HardMarginX = e.PageSettings.HardMarginX
            PrintItem.HardMarginY = e.PageSettings.HardMarginY
        End If

        PrintItem.IsPreview = pDocument.PrintController.IsPreview
        PrintItem.PageSize = e.PageBounds.Size
        PrintItem.MarginSize = pMargin
        PrintItem.PrintScale = PrintScale

        ' Lifts the index to the range start when a run begins below it.
        If PrintItem.PageIndex < PrintItem.PageIndex_Start Then
            PrintItem.PageIndex = PrintItem.PageIndex_Start
        End If

        PrintItem.Paint(e.Graphics)

        PrintItem.PageIndex += 1

        ' Once the index passes PageIndex_End the run stops, the preview returns to its first page
        ' and the page counter is updated to match.
        If PrintItem.PageIndex_End < PrintItem.PageIndex Then
            e.HasMorePages = False
            pPreviewCtrl.StartPage = 0
            ToolStripTextBox1.Text = (pPreviewCtrl.StartPage + 1) & "/" & PrintItem.PageCount
        Else
            e.HasMorePages = True
        End If

    End Sub

    Private Sub tbtnPre_Click(sender As Object, e As EventArgs) Handles tbtnPre.Click
        ' StartPage stays at 0 or above; the counter text is 1-based, so StartPage 0 shows 1/N.
        If pPreviewCtrl.StartPage > 0 Then
            pPreviewCtrl.StartPage -= 1
        End If
        ToolStripTextBox1.Text = (pPreviewCtrl.StartPage + 1) & "/" & PrintItem.PageCount

    End Sub

    Private Sub tbtnNext_Click(sender As Object, e As EventArgs) Handles tbtnNext.Click
        pPreviewCtrl.StartPage += 1
        ToolStripTextBox1.Text = (pPreviewCtrl.StartPage + 1) & "/" & PrintItem.PageCount

    End Sub

    Private Sub tcmbPrinter_Click(sender As Object, e As EventArgs) Handles tcmbPrinter.Click

    End Sub

    Private Sub tcmbPrinter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tcmbPrinter.SelectedIndexChanged
        ' Acts only on user choices; Text set from code while the combo lacks focus does not
        ' reload papers or re-render.
        If tcmbPrinter.Focused Then
            pDocument.DefaultPageSettings.PrinterSettings.PrinterName = tcmbPrinter.Text
            SetPaperNames()
            InvalidatePreview()
        End If
    End Sub

    Private Sub tcmbPaper_Click(sender As Object, e As EventArgs) Handles tcmbPaper.Click

    End Sub

    Private Sub tcmbPaper_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tcmbPaper.SelectedIndexChanged
        If tcmbPaper.Focused Then
            ' The table gives the index into PaperSizes for the chosen name.
            pDocument.DefaultPageSettings.PaperSize = pDocument.PrinterSettings.PaperSizes(hsPaperIndex(tcmbPaper.Text))
            InvalidatePreview()
        End If

    End Sub

    Private Sub tcmbUserFntScale_SelectedIndexChanged(sender As Object, e As EventArgs)
        InvalidatePreview()
    End Sub


    Private Sub tcmbLandscape_Click(sender As Object, e As EventArgs) Handles tcmbLandscape.Click

    End Sub
    Private Sub tcmbLandscape_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tcmbLandscape.SelectedIndexChanged
        If tcmbLandscape.Focused Then
            ' Only the flag is set here; InvalidatePreview turns it into swapped paper dimensions.
            If tcmbLandscape.Text = "縦" Then
                pDocument.DefaultPageSettings.Landscape = False
            Else
                pDocument.DefaultPageSettings.Landscape = True
            End If
            InvalidatePreview()
        End If

    End Sub

    Private Sub tcmbPreveiwScale_Click(sender As Object, e As EventArgs) Handles tcmbPreveiwScale.Click

    End Sub

    Private Sub tcmbPreveiwScale_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tcmbPreveiwScale.SelectedIndexChanged
        If tcmbPreveiwScale.Focused Then
            If tcmbPreveiwScale.Text = "全体表示" Then
                pPreviewCtrl.AutoZoom = True
            Else
                pPreviewCtrl.AutoZoom = False
                ' "150%" becomes 150 and then Zoom 1.5; Val yields 0 for text without a leading
                ' number.
                pPreviewCtrl.Zoom = CDbl(Val(tcmbPreveiwScale.Text.Replace("%", "")) / 100)
            End If
        End If

    End Sub

    Private Sub PrintPreviewControl1_Click(sender As Object, e As EventArgs) Handles pPreviewCtrl.Click
    End Sub


    Private Sub PrintPreviewControl1_MouseDown(sender As Object, e As MouseEventArgs) Handles pPreviewCtrl.MouseDown
        ' Gives the preview focus so that wheel events go to it.
        pPreviewCtrl.Focus()
    End Sub

    Private Sub PrintPreviewControl1_MouseWheel(sender As Object, e As MouseEventArgs) Handles pPreviewCtrl.MouseWheel

        ' Each 120 units of Delta is one page, and wheel up (positive) moves back: Delta -240
        ' moves StartPage forward by 2, while from StartPage 1 a Delta of 240 would go below 0 and
        ' leaves the page unchanged.
        Dim DeltaPage As Integer = e.Delta / 120

        If pPreviewCtrl.StartPage - DeltaPage >= 0 Then
            pPreviewCtrl.StartPage -= DeltaPage
        End If
        ToolStripTextBox1.Text = (pPreviewCtrl.StartPage + 1) & "/" & PrintItem.PageCount

    End Sub

    Private Sub ToolStripTextBox1_Click(sender As Object, e As EventArgs) Handles ToolStripTextBox1.Click


    End Sub

    Private Sub tbtnConfidental_Click(sender As Object, e As EventArgs) Handles tbtnConfidential.Click
        ' Toggles the flag, updates the toolbar icon and re-renders so the preview shows the new
        ' state.
        PrintItem.IsConfidential = Not PrintItem.IsConfidential
        SetConfidential(PrintItem.IsConfidential)
        InvalidatePreview()
    End Sub

End Class
