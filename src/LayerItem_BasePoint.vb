''' <summary>
''' Draws the horizontal and vertical reference segments of the BaseScale held at
''' StartUp.MSP.DSZ.BaseScale as blue lines with end ticks. Each segment's distance is written as a
''' label centred on the segment. A segment whose two endpoints coincide is not drawn. Font size
''' shrinks as DisplaySet.Scale grows above 1.
''' </summary>
Public Class LayerItem_BasePoint
    Inherits LayerItemBase

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Name As String)
        MyBase.New(Name)
    End Sub

    Public Overrides Sub Paint(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As Drawing.Graphics, DisplaySet As DisplaySet)
        MyBase.Paint(bgw, gr, DisplaySet)


        Dim ds As Single
        ' Divides the 9-point font size by Scale when Scale is above 1; at Scale 2 the font is 4.5
        ' points. Below 1 it stays at 9.
        If DisplaySet.Scale > 1 Then
            ds = DisplaySet.Scale
        Else
            ds = 1
        End If

        Dim pt1 As Drawing.Point
        Dim pt2 As Drawing.Point

        Dim fnt As New System.Drawing.Font("Yu Gothic UI", 9 / ds, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point)
        Dim sf As Drawing.StringFormat
        sf = New Drawing.StringFormat
        sf.Alignment = Drawing.StringAlignment.Center
        sf.LineAlignment = Drawing.StringAlignment.Center

        Dim S_String As String
        Dim SZ As Drawing.SizeF
        Dim PC As Drawing.PointF
        Dim Rt As Drawing.RectangleF

        Dim BS As BaseScale
        BS = StartUp.MSP.DSZ.BaseScale
        If IsDBNull(BS.BaseHor1X) = False AndAlso
            IsDBNull(BS.BaseHor1Y) = False AndAlso
            IsDBNull(BS.BaseHor2X) = False AndAlso
            IsDBNull(BS.BaseHor2Y) = False Then

            ' The Double values are rounded into the integer Point fields.
            pt1.X = BS.BaseHor1X
            pt1.Y = BS.BaseHor1Y
            pt2.X = BS.BaseHor2X
            pt2.Y = BS.BaseHor2Y

            ' Equal endpoints, for example all zeros after BaseScale.Initialize, skip the line,
            ' ticks and label.
            If pt1.Equals(pt2) = False Then
                gr.DrawLine(Drawing.Pens.DodgerBlue, pt1, pt2)
                ' Ticks run 8 units either side of each end, across the segment: vertical here,
                ' horizontal for the vertical segment below.
                gr.DrawLine(Drawing.Pens.DodgerBlue, pt1.X, pt1.Y - 8, pt1.X, pt1.Y + 8)
                gr.DrawLine(Drawing.Pens.DodgerBlue, pt2.X, pt2.Y - 8, pt2.X, pt2.Y + 8)
                PC.X = (pt1.X + pt2.X) / 2
                PC.Y = (pt1.Y + pt2.Y) / 2
                ' The distance is turned into text by implicit conversion. It is measured with the
                ' same font so the filled box exactly covers the label centred on the midpoint.
                S_String = BS.BaseHorDistance
                SZ = gr.MeasureString(S_String, fnt)
                Rt.X = PC.X - SZ.Width / 2
                Rt.Y = PC.Y - SZ.Height / 2
                Rt.Width = SZ.Width
                Rt.Height = SZ.Height

                gr.FillRectangle(Drawing.Brushes.DodgerBlue, Rt.X, Rt.Y, Rt.Width, Rt.Height)
                gr.DrawRectangle(Drawing.Pens.DodgerBlue, Rt.X, Rt.Y, Rt.Width, Rt.Height)

                ' White text on the filled box, centred on the midpoint by the StringFormat, one
                ' unit lower.
                gr.DrawString(S_String, fnt, Drawing.Brushes.White, PC.X, PC.Y + 1, sf)
            End If
        End If

        If IsDBNull(BS.BaseVer1X) = False AndAlso
           IsDBNull(BS.BaseVer1Y) = False AndAlso
           IsDBNull(BS.BaseVer2X) = False AndAlso
           IsDBNull(BS.BaseVer2Y) = False Then

            pt1.X = BS.BaseVer1X
            pt1.Y = BS.BaseVer1Y
            pt2.X = BS.BaseVer2X
            pt2.Y = BS.BaseVer2Y

            If pt1.Equals(pt2) = False Then
                gr.DrawLine(Drawing.Pens.DodgerBlue, pt1, pt2)
                gr.DrawLine(Drawing.Pens.DodgerBlue, pt1.X - 8, pt1.Y, pt1.X + 8, pt1.Y)
                gr.DrawLine(Drawing.Pens.DodgerBlue, pt2.X - 8, pt2.Y, pt2.X + 8, pt2.Y)
                PC.X = (pt1.X + pt2.X) / 2
                PC.Y = (pt1.Y + pt2.Y) / 2
                S_String = BS.BaseVerDistance
                SZ = gr.MeasureString(S_String, fnt)
                Rt.X = PC.X - SZ.Width / 2
                Rt.Y = PC.Y - SZ.Height / 2
                Rt.Width = SZ.Width
                Rt.Height = SZ.Height

                gr.FillRectangle(Drawing.Brushes.DodgerBlue, Rt.X, Rt.Y, Rt.Width, Rt.Height)
                gr.DrawRectangle(Drawing.Pens.DodgerBlue, Rt.X, Rt.Y, Rt.Width, Rt.Height)

                gr.DrawString(S_String, fnt, Drawing.Brushes.White, PC.X, PC.Y + 1, sf)
            End If
        End If

        ' Only the Font and StringFormat created here are disposed; the system Pens and Brushes
        ' are shared objects.
        fnt.Dispose()
        fnt = Nothing
        sf.Dispose()
        sf = Nothing

    End Sub

End Class
