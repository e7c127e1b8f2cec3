''' <summary>
''' Draws a filled triangular arrowhead at the end point of a line, in the pen's colour; the shaft
''' itself is not drawn.
''' </summary>
Public Module General_DrawShape

    ''' <summary>
    ''' 矢印の作成
    ''' </summary>
    ''' <param name="g">描画対象のグラフィックス</param>
    ''' <param name="pen">描画色を決定するペン</param>
    ''' <param name="startPoint">始発点座標</param>
    ''' <param name="endPoint">終着点座標（この座標に矢印の頭がかかれる）</param>
    ''' <param name="arrowLength">矢印の深さ</param>
    ''' <param name="arrowAngle">矢印の開き具合</param>
    ''' <remarks>https://teratail.com/questions/109173</remarks>
    Public Sub DrawArrowHead(ByVal g As Graphics,
        ByVal pen As Pen,
        ByVal startPoint As PointF,
        ByVal endPoint As PointF,
        ByVal arrowLength As Single,
        ByVal arrowAngle As Single)

        '始点と終点の成す角度から矢印の向きを求める
        Dim dx As Single = endPoint.X - startPoint.X
        ' Direction of the line in degrees, measured from start to end.
        Dim angle As Single = CSng(Math.Atan2(endPoint.Y - startPoint.Y, dx) _
                            * 180.0 / Math.PI)

        Dim p1 As New PointF(endPoint.X, endPoint.Y)
        ' p2 and p3 lie arrowLength back from the tip, turned by minus and plus arrowAngle. From
        ' (0,0) to (10,0) with length 5 and angle 30, they are about (5.67, 2.5) and (5.67, -2.5).
        Dim p2 As New PointF(
            CSng(p1.X - arrowLength * Math.Cos((angle - arrowAngle) * Math.PI / 180)),
            CSng(p1.Y - arrowLength * Math.Sin((angle - arrowAngle) * Math.PI / 180)))
        Dim p3 As New PointF(
            CSng(p1.X - arrowLength * Math.Cos((angle + arrowAngle) * Math.PI / 180)),
            CSng(p1.Y - arrowLength * Math.Sin((angle + arrowAngle) * Math.PI / 180)))

        ' 塗りつぶし
        Using brush As New SolidBrush(pen.Color)
            g.FillPolygon(brush, {p1, p2, p3})
        End Using

    End Sub

End Module
