''' <summary>
''' Paints each KouteiItems row as a coloured bar on the Kouteihyou timeline, then a 2-unit frame
''' round the whole table area. Each bar's rectangle comes from KouteihyouArea.GetRectangle, using
''' the row's staff index, row span, start time and end time. Nothing is drawn when DT_KondateStaffs
''' has no rows.
''' </summary>
Public Class LayerItem_KouteihyouItems
    Inherits LayerItemBase

    Public Sub New()
    End Sub
    Public Sub New(ByVal Name As String)
        MyBase.New(Name)

    End Sub
    Public Overrides Sub Paint(ByRef bgw As System.ComponentModel.BackgroundWorker,
                               ByVal gr As System.Drawing.Graphics,
                               ByVal DisplaySet As DisplaySet)
        MyBase.Paint(bgw, gr, DisplaySet)

        If StartUp.MSP.KTH.HinagataInfo.DT_KondateStaffs.Rows.Count = 0 Then Return
        gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim H As MSP_HinagataInfo = StartUp.MSP.KTH.HinagataInfo
        Dim A As MSP_KouteihyouArea = StartUp.MSP.KTH.KouteihyouArea
        Dim I As MSP_KouteihyouItems = StartUp.MSP.KTH.KouteihyouItems
        Dim KD As MSP_KouteiDefine_Kuiki = StartUp.MSP.KTH.KuikiDefine

        '他、原紙から呼ばれた場合共通
        Dim P As New Pen(Brushes.Black)
        Dim B As New SolidBrush(Color.Empty)

        '行項目
        Dim SR As Integer
        Dim SC As Integer
        Dim ST As Date
        Dim ET As Date
        Dim PR As RectangleF
        Dim SC1 As Color
        Dim SC2 As Color

        Dim LabelFont As Font
        Dim LabelFontSize As Single
        Dim LabelMoji As String
        Dim LabelMesureSize As SizeF
        Dim LabelRect As RectangleF

        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Near
        SF.LineAlignment = StringAlignment.Center

        For Each RI As DataRow In I.DT_KouteiItems.Rows
            SR = RI.Item("StaffRowIndex")
            SC = RI.Item("ConcatRowCount")
            ST = RI.Item("StartTime")
            ET = RI.Item("EndTime")

            ' A non-empty Kuiki takes its fill colour from the KuikiDefine entry, and only rows
            ' without one use their own BackColor. ForeColor colours the caption in both cases.
            If RI.Item("Kuiki").ToString <> "" Then
                SC1 = General_Graphics.GetColor_fromHexColor(KD.GetBackColor(RI.Item("Kuiki").ToString))
            Else
                SC1 = General_Graphics.GetColor_fromHexColor(RI.Item("BackColor").ToString)
            End If
            SC2 = General_Graphics.GetColor_fromHexColor(RI.Item("ForeColor").ToString)

            PR = A.GetRectangle(SR, SC, ST, ET, H)
            B.Color = SC1
            gr.FillRectangle(B, PR)

            '開始、終了
            P.Width = 2
            ' A 2-unit line with an arrowhead runs along the middle of the bar, from its start
            ' time to its end time.
            gr.DrawLine(P, PR.X, PR.Y + PR.Height / 2, PR.X + PR.Width, PR.Y + PR.Height / 2)
            General_DrawShape.DrawArrowHead(gr, P, New PointF(PR.X, PR.Y + PR.Height / 2), New PointF(PR.X + PR.Width, PR.Y + PR.Height / 2), 16, 30)
            P.Width = 1

            'Fontのサイズ
            LabelFontSize = Val(RI.Item("FontSize").ToString)
            LabelFont = New Font(StartUp.FrmMain.Font.Name, LabelFontSize, FontStyle.Regular)
            LabelMoji = RI.Item("Caption").ToString
            LabelMesureSize = gr.MeasureString(LabelMoji, LabelFont)

            ' The caption box is as wide as the text but no wider than the bar. Text 60 wide on a
            ' 200-wide bar gives a 60-wide box, leaving the arrow visible to its right.
            If LabelMesureSize.Width < PR.Width Then
                LabelRect = New RectangleF(PR.X, PR.Y, LabelMesureSize.Width, PR.Height)
            Else
                LabelRect = New RectangleF(PR.X, PR.Y, PR.Width, PR.Height)
            End If

            ' B still holds the fill colour at this point, so this patch hides the arrow behind
            ' the caption. B switches to ForeColor only after this fill.
            gr.FillRectangle(B, LabelRect)
            B.Color = SC2
            gr.DrawString(LabelMoji, LabelFont, B, LabelRect, SF)
            gr.DrawRectangle(P, PR.X, PR.Y, PR.Width, PR.Height)

            ' Each row's font is created and disposed inside the loop.
            LabelFont.Dispose()
            LabelFont = Nothing
        Next


        Dim TX As Single = StartUp.MSP.KTH.KouteihyouArea.Kouteihyou_X
        Dim TY As Single = StartUp.MSP.KTH.KouteihyouArea.Kouteihyou_Y
        Dim TW As Single = StartUp.MSP.KTH.KouteihyouArea.Kouteihyou_W
        Dim TH As Single = StartUp.MSP.KTH.KouteihyouArea.Kouteihyou_H
        Dim TR As RectangleF = New Rectangle(TX, TY, TW, TH)
        P.Color = Color.Black
        P.Width = 2
        gr.DrawRectangle(P, TR.X, TR.Y, TR.Width, TR.Height)


        P.Dispose()
        P = Nothing
        B.Dispose()
        B = Nothing
        SF.Dispose()
        SF = Nothing
    End Sub

End Class
