''' <summary>
''' 元に戻す（Ctrl+Z）・やり直す（Ctrl+Shift+Z）：各画面で編集し、キーで戻してやり直す
''' </summary>
Public Class HistoryTests

    ''' <summary>
    ''' Runs a protected Control method, such as OnMouseDown, through reflection so that the
    ''' control's own handlers fire as if Windows had sent the event; if name is not a non-public
    ''' instance method of Control, GetMethod returns Nothing and the call throws.
    ''' </summary>
    Private Shared Sub Raise(c As Control, name As String, e As EventArgs)
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Keys are delivered through OnPreviewKeyDown, so shortcuts such as Ctrl+Z reach the control's
    ''' PreviewKeyDown handling without needing focus or a message loop.
    ''' </summary>
    Private Shared Sub Press(c As Control, keys As Keys)
        Raise(c, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(keys))
    End Sub

    ''' <summary>画面の大きさを与え、背景の描画が終わるのを待つ</summary>
    Private Shared Sub Show(c As Control, bgw As ComponentModel.BackgroundWorker)
        c.Size = New Size(800, 600)
        ' A BackgroundWorker stays busy until its completion is posted back to the UI thread, so
        ' without DoEvents this loop would never end.
        While bgw.IsBusy
            Application.DoEvents()
        End While
    End Sub

    <Fact>
    Public Sub DousenzuLineIsUndoneAndRedone()
        TestHost.NewDocumentWithMenus("カレー|人参/玉葱|田中,鈴木", "サラダ|胡瓜|佐藤")
        Dim doc As ucDousenzu_Document = StartUp.ucDSZ_DOC
        Dim layout As DousenzuLayout = StartUp.MSP.DSZ.Layout
        Show(doc, layout.bgwPaint)
        ' Draws with the first line definition in DT_DsnShokuzai; the document must already
        ' contain ingredients for Rows(0) to exist.
        layout.SetDousenDefineID(StartUp.MSP.DSZ.DousenDefine_Shokuzai.DT_DsnShokuzai.Rows(0)("Shokuzai_ID").ToString)
        layout.ActiveControlMode = DousenzuLayout.ControlMode.AddDousen
        ' Down and up use the same point, so in AddDousen mode a plain click without movement is
        ' expected to add exactly one Dousen row.
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0)
        Raise(doc, "OnMouseDown", e)
        Raise(doc, "OnMouseUp", e)
        Assert.Equal(1, StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows.Count)

        Press(doc, Keys.Control Or Keys.Z)
        ' Undo must remove the line's points as well as the line itself, and redo must bring back
        ' one of each.
        Assert.Equal(0, StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows.Count)
        Assert.Equal(0, StartUp.MSP.DSZ.Dousen.DT_Point.Rows.Count)

        Press(doc, Keys.Control Or Keys.Shift Or Keys.Z)
        Assert.Equal(1, StartUp.MSP.DSZ.Dousen.DT_Dousen.Rows.Count)
        Assert.Equal(1, StartUp.MSP.DSZ.Dousen.DT_Point.Rows.Count)
    End Sub

    <Fact>
    Public Sub KouteihyouTaskIsUndoneAndRedone()
        TestHost.NewDocumentWithMenus("カレー|人参/玉葱|田中,鈴木", "サラダ|胡瓜|佐藤")
        Dim doc As ucKouteihyou_Document = StartUp.ucKTH_DOC
        Dim layout As KouteihyouLayout = StartUp.MSP.KTH.Layout
        Show(doc, layout.bgwPaint)
        Dim HI As MSP_HinagataInfo = StartUp.MSP.KTH.HinagataInfo
        ' Aims 40 minutes after the start of work, halfway down staff row 0, in chart coordinates;
        ' the point is then mapped through the display's Offset and Scale to get the screen pixel
        ' to click.
        Dim pt As PointF = StartUp.MSP.KTH.KouteihyouArea.GetCoordinates_FromTimeAndRateY(0, HI.WorkTime_Start.AddMinutes(40), 0.5, HI)
        pt = layout.DisplaySet.GetRelationalLocation(pt, layout.DisplaySet.Offset, layout.DisplaySet.Scale)
        layout.ActiveControlMode = KouteihyouLayout.ControlMode.AddKouteiItem
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, CInt(pt.X), CInt(pt.Y), 0)
        Raise(doc, "OnMouseDown", e)
        Raise(doc, "OnMouseUp", e)
        Assert.Equal(1, StartUp.MSP.KTH.KouteihyouItems.DT_KouteiItems.Rows.Count)

        Press(doc, Keys.Control Or Keys.Z)
        Assert.Equal(0, StartUp.MSP.KTH.KouteihyouItems.DT_KouteiItems.Rows.Count)

        Press(doc, Keys.Control Or Keys.Shift Or Keys.Z)
        Assert.Equal(1, StartUp.MSP.KTH.KouteihyouItems.DT_KouteiItems.Rows.Count)
        ' Redo restores the whole row, including the default caption "工程" that a newly added task
        ' receives.
        Assert.Equal("工程", StartUp.MSP.KTH.KouteihyouItems.DT_KouteiItems.Rows(0)("Caption").ToString)
    End Sub
End Class
