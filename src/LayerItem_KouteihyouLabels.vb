''' <summary>
''' Paints every KouteiLabels row by passing its DefineID, and the rectangle
''' KouteihyouArea.GetKouteiLabelRect gives for it, to the layout's PaintLabel, which does the
''' drawing.
''' </summary>
Public Class LayerItem_KouteihyouLabels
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

        ' Unlike the items layer, this layer has no check on DT_KondateStaffs, so labels are
        ' painted even when there are no Kondate rows.
        gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim H As MSP_HinagataInfo = StartUp.MSP.KTH.HinagataInfo
        Dim A As MSP_KouteihyouArea = StartUp.MSP.KTH.KouteihyouArea
        Dim L As MSP_KouteihyouLabels = StartUp.MSP.KTH.KouteihyouLabels

        '他、原紙から呼ばれた場合共通
        Dim P As New Pen(Brushes.Black)
        Dim B As New SolidBrush(Color.Empty)


        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center

        '行項目
        Dim CN As String
        Dim R As RectangleF
        For Each RL As DataRow In L.DT_KouteiLabels.Rows
            CN = RL.Item("DefineID").ToString
            R = A.GetKouteiLabelRect(RL, H)
            StartUp.MSP.KTH.Layout.PaintLabel(gr, CN, R.X, R.Y, R.Width, R.Height)
        Next

        P.Dispose()
        P = Nothing
        B.Dispose()
        B = Nothing
        SF.Dispose()
        SF = Nothing
    End Sub

End Class
