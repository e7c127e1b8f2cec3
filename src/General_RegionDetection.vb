''' <summary>
''' Tests whether a point lies inside an axis-aligned rectangle, edges included, or inside an
''' ellipse centred at (h, k) with semi-axes a and b.
''' </summary>
Public Module General_RegionDetection
    Public Function IsPointInRectangle(x As Double, y As Double, rectX As Double, rectY As Double, rectW As Double, rectH As Double) As Boolean
        If (rectX <= x AndAlso x <= (rectX + rectW)) AndAlso (rectY <= y AndAlso y <= (rectY + rectH)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsPointInEllipse(x As Double, y As Double, h As Double, k As Double, a As Double, b As Double) As Boolean
        Return ((x - h) ^ 2) / (a ^ 2) + ((y - k) ^ 2) / (b ^ 2) <= 1
    End Function
End Module
