''' <summary>
''' Paints every row of the shape table onto the layer's graphics, in ascending Shape_ZOrder and
''' then Shape_ID order, so later rows cover earlier ones. Each row is rotated about its own center
''' by temporarily replacing the graphics transform. The row is filled and outlined according to its
''' type, and then any linked entry in the text table is drawn inside the same rotated rectangle. A
''' single pen and brush are recolored for each row and disposed at the end, and the transform
''' captured before the loop is put back once all rows are drawn.
''' </summary>
Public Class LayerItem_Shape
    Inherits LayerItemBase

    Public Sub New()

    End Sub
    Public Sub New(Name As String)

        MyBase.New(Name)

    End Sub

    Public Overrides Sub Paint(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As System.Drawing.Graphics, DisplaySet As DisplaySet)

        ' The base class paints first, so the shapes are drawn on top of whatever it produces.
        MyBase.Paint(bgw, gr, DisplaySet)

        ' With an empty table the method returns before changing the text hint or the transform.
        If StartUp.MSP.DSZ.Shape.DT_Shape.Rows.Count = 0 Then Exit Sub


        gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias


        ' These two objects are shared by all rows; every row sets their color again before use,
        ' so no value carries over from the previous row.
        Dim myPen As New System.Drawing.Pen(Brushes.Black)
        Dim myBrush As New SolidBrush(Color.Empty)

        Dim ColorCode As String
        Dim dr As DataRow, FontBuf As Font = Nothing
        Dim HT As New Hashtable

        Dim Shape_X, Shape_Y, Shape_Width, Shape_Height As Single
        Dim myRectF As RectangleF
        Dim myShapeType As Integer, str As String, strTextID As String
        Dim FontBold, FontItalic As Boolean
        Dim myFontStyle As FontStyle = FontStyle.Regular


        ' The starting transform is cloned once per row, so each row rotates from the same base
        ' and rotations never add up across rows.
        Dim BaseTransform As Drawing2D.Matrix = gr.Transform
        ' An empty filter selects every row; only the sort order is applied.
        For Each dr In StartUp.MSP.DSZ.Shape.DT_Shape.Select("", "[Shape_ZOrder] ASC,[Shape_ID] ASC")

            ' A row without a type is skipped entirely, so its text is not drawn either.
            If IsDBNull(dr.Item("Shape_Type")) Then
                Continue For

            Else
                myShapeType = CInt(dr.Item("Shape_Type"))
            End If

            ColorCode = dr.Item("Shape_BackgroundColor").ToString
            myBrush.Color = General_Graphics.GetColor_fromHexColor(ColorCode)
            ColorCode = dr.Item("Shape_BorderColor").ToString
            myPen.Color = General_Graphics.GetColor_fromHexColor(ColorCode)
            myPen.Width = dr.Item("Shape_BorderWidth")
            ' A zero-width GDI+ pen still draws a hairline, so the border color is made fully
            ' transparent to hide the outline.
            If myPen.Width = 0 Then
                myPen.Color = Color.FromArgb(0, 0, 0, 0)
            End If
            Shape_X = CSng(dr.Item("Shape_X"))
            Shape_Y = CSng(dr.Item("Shape_Y"))
            Shape_Width = CSng(dr.Item("Shape_Width"))
            Shape_Height = CSng(dr.Item("Shape_Height"))
            '図形の中心で回転させる（文字も同じ回転で描く）
            Dim RotateTransform As Drawing2D.Matrix = BaseTransform.Clone
            ' The angle from Shape_Rotation is in degrees, around the shape's center; for X=10,
            ' Y=20, Width=100, Height=40 the pivot is (60, 40).
            RotateTransform.RotateAt(CSng(dr.Item("Shape_Rotation")), New PointF(Shape_X + Shape_Width / 2, Shape_Y + Shape_Height / 2))
            gr.Transform = RotateTransform

            ' A NaN width or height leaves a zero-size text rectangle anchored at the shape's
            ' corner.
            If Shape_Width.ToString = "NaN" OrElse Shape_Height.ToString = "NaN" Then
                myRectF = New RectangleF(Shape_X, Shape_Y, 0, 0)
            Else
                myRectF = New RectangleF(Shape_X, Shape_Y, Shape_Width, Shape_Height)
            End If

            ' Shapes with a non-positive width or height, or with an unlisted type, draw nothing
            ' here, but their text is still drawn below.
            If Shape_Width > 0 AndAlso Shape_Height > 0 Then
                Select Case myShapeType
                    Case MSP_Shape.ShapeType.Rectangle
                        '矩形
                        gr.FillRectangle(myBrush, Shape_X, Shape_Y, Shape_Width, Shape_Height)
                        gr.DrawRectangle(myPen, Shape_X, Shape_Y, Shape_Width, Shape_Height)

                    Case MSP_Shape.ShapeType.Ellipse
                        '楕円
                        gr.FillEllipse(myBrush, Shape_X, Shape_Y, Shape_Width, Shape_Height)
                        gr.DrawEllipse(myPen, Shape_X, Shape_Y, Shape_Width, Shape_Height)

                    Case MSP_Shape.ShapeType.HalfEllipseRectangle
                        '半楕円の長方形（楕円で描く）
                        gr.FillEllipse(myBrush, Shape_X, Shape_Y, Shape_Width, Shape_Height)
                        ' This shape is drawn as an ellipse, so it is round only when the stored
                        ' width equals the height.
                        gr.DrawEllipse(myPen, Shape_X, Shape_Y, Shape_Width, Shape_Height)

                    ' The bounds are rounded to whole pixels, and each corner arc has a fixed
                    ' diameter of 20. For bounds (0,0,100,50) the arcs start at (0,0), (80,0),
                    ' (80,30) and (0,30), going clockwise.
                    Case MSP_Shape.ShapeType.RoundedRectangle
                        ' 角丸長方形
                        Dim rect As New Rectangle(CInt(Shape_X), CInt(Shape_Y), CInt(Shape_Width), CInt(Shape_Height))
                        'かどまるの大きさ
                        Dim roundingHeight As Integer = 20


                        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()

                        myPath.AddArc(rect.X, rect.Y, roundingHeight, roundingHeight, 180, 90)
                        myPath.AddArc(rect.Right - roundingHeight, rect.Y, _
                            roundingHeight, roundingHeight, 270, 90)
                        myPath.AddArc(rect.Right - roundingHeight, rect.Bottom - roundingHeight, _
                            roundingHeight, roundingHeight, 0, 90)
                        myPath.AddArc(rect.X, rect.Bottom - roundingHeight, _
                                roundingHeight, roundingHeight, 90, 90)

                        ' Consecutive arcs are joined by straight edges automatically; this step
                        ' adds the final edge from the bottom-left arc back to the top-left one.
                        myPath.CloseFigure()

                        gr.FillPath(myBrush, myPath)
                        gr.DrawPath(myPen, myPath)
                        myPath.Dispose()
                        myPath = Nothing

                End Select
            End If

            ' Rows.Find looks up the text table by its primary key, using this ID.
            strTextID = dr.Item("Shape_TextID").ToString
            If strTextID = "" Then Continue For

            Dim drTextInfo As DataRow = StartUp.MSP.DSZ.Text.DT_Text.Rows.Find(strTextID)
            If IsNothing(drTextInfo) Then Continue For
            '描画する 文字列 が存在しない

            str = drTextInfo.Item("Text_String").ToString
            If str = "" Then Continue For
            '描画する 文字列 が存在しない


            Dim myCenterX As Single = Shape_X + Shape_Width / 2
            Dim myCenterY As Single = Shape_Y + Shape_Height / 2


            'フォント
            Dim FName As String = CType(drTextInfo!Text_FontName, String)
            'サイズ
            Dim FSize As Single = CSng(drTextInfo!Text_FontSize)
            Dim fX As Single = myCenterX + drTextInfo!Text_X
            Dim fY As Single = myCenterY + drTextInfo!Text_Y

            ' The StringFormat object is stored directly in the text row and is used as it is, not
            ' rebuilt.
            Dim sf As StringFormat = CType(drTextInfo!Text_StringFormat, StringFormat)

            ColorCode = drTextInfo!Text_Color.ToString
            ' The shared brush now carries the text color; the next row's background color
            ' overwrites it at the top of the loop.
            myBrush.Color = General_Graphics.GetColor_fromHexColor(ColorCode)
            myFontStyle = Nothing
            If FontBold Then
                myFontStyle += FontStyle.Bold
            End If
            If FontItalic Then
                myFontStyle += FontStyle.Italic
            End If
            FontBuf = New Font(FName, FSize, myFontStyle)
            ' The text is laid out inside the shape's rectangle under the same rotation, so it
            ' turns together with the shape.
            gr.DrawString(str, FontBuf, myBrush, myRectF, sf)

            ' A new font is created for every row and released right after drawing.
            If Not IsNothing(FontBuf) Then FontBuf.Dispose() : FontBuf = Nothing

        Next
        ' The unrotated transform is restored, so later painting on this graphics is not affected
        ' by the last shape's rotation.
        gr.Transform = BaseTransform

        myPen.Dispose()
        myPen = Nothing

        myBrush.Dispose()
        myBrush = Nothing

    End Sub


End Class
