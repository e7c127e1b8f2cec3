''' <summary>
''' Draws the fixed page of the Kouteihyou sheet for the current HinagataInfo onto gr. It draws a
''' centred title, a row of legend colour boxes from KuikiDefine, the meal service date, a header
''' row with half-hour ticks, one block per Kondate row with a row per staff, a frame round the body
''' and a red point box. Most positions are fixed offsets from a 48-unit margin and PrintArea_W.
''' Legend placement, tick X positions and the point text come from KouteihyouArea, and its
''' GetRectangle is the same call the items layer uses to place its bars. Nothing is drawn, not even
''' the white background, when DT_KondateStaffs has no rows.
''' </summary>
Public Class LayerItem_HinagataInfo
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

        ' Clear fills the whole clip region, so anything drawn on gr before this line, including
        ' by MyBase.Paint, is covered with white.
        gr.Clear(Color.White)
        Dim H As MSP_HinagataInfo = StartUp.MSP.KTH.HinagataInfo
        Dim A As MSP_KouteihyouArea = StartUp.MSP.KTH.KouteihyouArea
        Dim P As New Pen(Brushes.Black)
        Dim B As New SolidBrush(Color.Empty)
        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        Dim F1 As New Font(StartUp.FrmMain.Font.Name, 16, FontStyle.Regular)
        Dim F1F As New Font(StartUp.FrmMain.Font.Name, 7, FontStyle.Regular)
        Dim F2 As New Font(StartUp.FrmMain.Font.Name, 12, FontStyle.Regular)
        Dim F3 As New Font(StartUp.FrmMain.Font.Name, 9, FontStyle.Regular)
        Dim F4 As New Font(StartUp.FrmMain.Font.Name, 9, FontStyle.Regular)


        '見出し
        Dim TT_X As Single = 48
        Dim TT_Y As Single = 48
        Dim TT_W As Single = StartUp.MSP.KTH.KouteihyouArea.PrintArea_W
        Dim TR_X As Single = TT_X
        Dim TR_Y As Single = TT_Y
        ' The title keeps a 48-unit margin on both sides: with PrintArea_W 1000 it spans X 48 to
        ' 952, width 904. The date row and table body reuse this width.
        Dim TR_W As Single = TT_W - TT_X * 2
        Dim TT_H As Single = 48
        ' Rectangle takes Integer arguments, so these Single values are rounded to whole units
        ' here and in each later New Rectangle.
        Dim TT_Rect As New Rectangle(TR_X, TR_Y, TR_W, TT_H)
        gr.DrawString(H.Title, F1, Brushes.Black, TT_Rect, SF)

        '凡例
        Dim LG_X As Single
        Dim LG_Y As Single = StartUp.MSP.KTH.KouteihyouArea.Legend_Y
        Dim LG_W As Single
        Dim LG_H As Single
        Dim LG_OffsetX As Single = 0
        Dim LG_Rect As Rectangle
        Dim LC As Color
        Dim LT As String
        Dim LG_MeasureF As SizeF

        For Each R As DataRow In StartUp.MSP.KTH.KuikiDefine.DT_KuikiDefine.Rows
            ' Not binds more loosely than =, so the test reads Not (value = False): a row becomes
            ' a legend box only when IsLegendItem is present and not False.
            If IsDBNull(R.Item("IsLegendItem")) = False AndAlso Not R.Item("IsLegendItem") = False Then '凡例表示オプション

                LT = R.Item("Caption").ToString
                LC = General_Graphics.GetColor_fromHexColor(R.Item("BackColor").ToString)

                LG_MeasureF = gr.MeasureString(LT, F1F)
                LG_W = LG_MeasureF.Width + 8
                LG_H = LG_MeasureF.Height + 8

                LG_X = StartUp.MSP.KTH.KouteihyouArea.Legend_X + LG_OffsetX
                ' Centres the box in the legend band: with Legend_Y 100, Legend_H 40 and a box 20
                ' high, the box starts at Y 110. This replaces the value LG_Y was first given.
                LG_Y = StartUp.MSP.KTH.KouteihyouArea.Legend_Y + StartUp.MSP.KTH.KouteihyouArea.Legend_H / 2 - LG_H / 2
                LG_Rect = New Rectangle(LG_X, LG_Y, LG_W, LG_H)
                B.Color = LC
                gr.FillRectangle(B, LG_Rect)
                P.Color = Color.Black
                P.Width = 1
                gr.DrawRectangle(P, LG_Rect)
                B.Color = Color.Black
                gr.DrawString(LT, F1F, B, LG_Rect, SF)
                ' Boxes run right from Legend_X, and each advances the offset by its width plus an
                ' 8-unit gap: widths 50 and 70 start at offsets 0 and 58.
                LG_OffsetX += LG_W + 8 '単語間のスペース
            End If
        Next

        '日付
        Dim DT_X As Single = TT_X
        Dim DT_Y As Single = TT_Y + TT_H
        Dim DT_W As Single = TT_W - TT_X * 2
        Dim DT_H As Single = 52
        Dim DT_Rect As New Rectangle(DT_X, DT_Y, DT_W, DT_H)
        Dim DT_Text As String
        If StartUp.MSP.CNF.IsJapaneseDate Then
            DT_Text = General_Date.ConvJapaneseEra(H.MealServiceDay)
        Else
            DT_Text = H.MealServiceDay.ToString("yyyy 年 M 月 d 日 (ddd)")
        End If
        ' The date is right-aligned in its row. Alignment is set back to Center straight after
        ' because the header labels and table cells below rely on it.
        SF.Alignment = StringAlignment.Far
        gr.DrawString(DT_Text, F2, Brushes.Black, DT_Rect, SF)
        SF.Alignment = StringAlignment.Center

        'テーブル定義:1行目:見出し
        Dim K1_X As Single = TT_X
        ' The header row starts below the title and date at 48 + 48 + 52 = 148 and is 40 high. The
        ' body starts at 188, and each staff row in it is 120 high.
        Dim K1_Y As Single = TT_Y + TT_H + DT_H
        Dim K1_W As Single
        Dim K1_H As Single = 40
        Dim K1_Rect As Rectangle
        '行
        Dim K_H As Single = 120

        'テーブル定義:本文
        Dim K2_X As Single = TT_X
        Dim K2_Y As Single = TR_Y + TT_H + DT_H + K1_H
        Dim K2_W As Single = TR_W
        Dim K2_H As Single
        Dim K2_Rect As Rectangle

        '固定
        Dim S_X As Single = K2_X
        Dim S_Y As Single
        Dim S_W As Single = 200
        Dim S_H As Single = K_H
        Dim S_Rect As Rectangle

        '園児
        Dim J_X As Single = S_X + S_W
        Dim J_Y As Single
        Dim J_W As Single = 128
        Dim J_H As Single = K_H
        Dim C_Rows As Integer = 0
        Dim J_Rect As Rectangle

        '死角
        Dim C_X As Single = J_X + J_W
        Dim C_Y As Single 'Y座標は行設定時に毎行割り当て
        ' The timeline column takes whatever width the 200-wide Kondate column and the 128-wide
        ' staff column leave: with a body width of 904 that is 576.
        Dim C_W As Single = K2_W - S_W - J_W
        Dim C_H As Single = K_H
        Dim C_Rect As Rectangle

        '献立
        K1_X = K2_X
        K1_W = S_W
        K1_Rect = New Rectangle(K1_X, K1_Y, K1_W, K1_H)
        gr.DrawString("献立", F3, Brushes.Black, K1_Rect, SF)

        '担当者
        K1_X = K2_X + S_W
        K1_W = J_W
        K1_Rect = New Rectangle(K1_X, K1_Y, K1_W, K1_H)
        gr.DrawString("担当者", F3, Brushes.Black, K1_Rect, SF)

        '時間
        Dim D1 As Date = A.GetDisplayStartTime(H) '表のスタート時間
        Dim R1 As TimeSpan = A.GetDisplayEndTime(H) - D1 '分数で差を計算
        ' RC is the number of half-hour steps, rounded up: 9:10 to 11:00 is 110 minutes, which
        ' gives 4.
        Dim RC As Integer = Math.Ceiling(R1.TotalMinutes / 30)  '30分間隔に分割
        Dim DX As Date
        K1_W = C_W / RC
        For I As Integer = 1 To RC '時間表
            ' Each DX is a half or whole hour counted from the top of D1's hour: with D1 at 9:45,
            ' I = 1 gives 9:30 and I = 2 gives 10:00.
            DX = D1.AddMinutes(I * 30 - D1.Minute) '正定時刻を求める
            ' Ticks at or before the start are skipped, so with D1 at 9:45 the 9:30 tick is
            ' dropped. A start on the hour gets no label for the start itself.
            If D1 < DX Then '端数がある時だけ
                ' X comes from GetRectangle with row -1. The label is centred on that X, and a
                ' 6-unit tick rises from the header's bottom edge.
                Dim TimeRect As RectangleF = A.GetRectangle(-1, 1, DX, DX.AddMinutes(30), H)
                K1_X = TimeRect.X
                K1_Rect = New Rectangle(K1_X, K1_Y, K1_W, K1_H)
                gr.DrawString(DX.ToString("H:mm"), F3, Brushes.Black, K1_X, K1_Y + K1_H / 2, SF)
                gr.DrawLine(Pens.Black, K1_X, K1_Y + K1_H, K1_X, K1_Y + K1_H - 6)
            End If
        Next

        Dim KN As String
        Dim KA() As String
        For Each R As DataRow In H.DT_KondateStaffs.Rows
            'ヘッダー
            KN = R.Item("Kondate").ToString

            'ヘッダーの高さ
            KA = R.Item("Staffs").ToString.Replace(" ", "").Split(",")
            ' C_Rows counts staff rows already drawn across all Kondate rows. A first Kondate with
            ' 2 staff fills Y 188 to 428, and the next one starts at 428.
            S_Y = K2_Y + C_Rows * J_H
            S_H = (KA.Count * J_H)

            '献立
            S_Rect = New Rectangle(S_X, S_Y, S_W, S_H)
            P.Color = Color.Black
            P.Width = 1
            gr.DrawRectangle(P, S_Rect)

            gr.DrawString(KN, F4, Brushes.Black, S_Rect, SF)

            For I1 As Integer = 0 To KA.Length - 1
                'スタッフ
                Dim StaffName As String = KA(I1)
                J_Y = S_Y + J_H * I1

                J_Rect = New Rectangle(J_X, J_Y, J_W, J_H)
                gr.DrawRectangle(P, J_Rect)
                gr.DrawString(StaffName, F4, Brushes.Black, J_Rect, SF)

                '死角
                C_Y = J_Y
                C_Rect = New Rectangle(C_X, C_Y, C_W, C_H)
                ' Only the outline of the timeline cell is drawn here; this layer puts nothing
                ' inside it.
                gr.DrawRectangle(P, C_Rect)

                C_Rows += 1
            Next


        Next

        '全体
        K2_H = K_H * C_Rows
        K2_Rect = New Rectangle(K2_X, K2_Y, K2_W, K2_H)
        P.Color = Color.Black
        P.Width = 2
        gr.DrawRectangle(P, K2_Rect)

        'ポイント
        Dim PT_X As Single = K2_X
        ' The point heading and box sit directly under the body, so they move down as staff rows
        ' are added.
        Dim PT_Y As Single = K2_Y + K2_H
        Dim PT_W As Single = K2_W
        Dim PT_H As Single = 40
        Dim PT_Rect As New Rectangle(PT_X, PT_Y, PT_W, PT_H)
        Dim PT_Text As String
        PT_Text = "＜ポイント＞"
        SF.Alignment = StringAlignment.Near

        gr.DrawString(PT_Text, F4, Brushes.Red, PT_Rect, SF)

        Dim PB_X As Single = PT_X
        Dim PB_Y As Single = PT_Y + PT_H
        Dim PB_W As Single = PT_W
        Dim PB_H As Single = 120
        Dim PB_Rect As New Rectangle(PB_X, PB_Y, PB_W, PB_H)
        Dim PB_Text As String = A.PointBoxText
        gr.DrawRectangle(P, PB_Rect)

        SF.Alignment = StringAlignment.Near
        gr.DrawString(PB_Text, F4, Brushes.Red, PB_Rect, SF)

        P.Dispose()
        P = Nothing
        B.Dispose()
        B = Nothing
        SF.Dispose()
        SF = Nothing
        F1.Dispose()
        F1 = Nothing
        F1F.Dispose()
        F1F = Nothing
        F2.Dispose()
        F2 = Nothing
        F3.Dispose()
        F3 = Nothing
        F4.Dispose()
        F4 = Nothing

    End Sub

End Class
