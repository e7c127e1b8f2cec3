''' <summary>
''' Base for a drawable layer with its own bitmap, visibility flag and coordinate rectangle.
''' Subclasses override Paint to draw into a supplied Graphics. NewImage, GetGraphics and the
''' dispose helpers manage the bitmap and the Graphics object that draws on it.
''' </summary>
Public Class LayerItemBase

#Region "フィールド"
    Public Name As String
    Public IMG As Drawing.Bitmap
    Public CoordinatesRect As Drawing.RectangleF
    Public IsVisible As Boolean = True
#End Region

#Region "コンストラクタ"
    Public Sub New()

    End Sub
    Public Sub New(LayerName As String)
        Name = LayerName
    End Sub
#End Region

    Public Sub NewImage(w As Integer, h As Integer)
        ' A zero or negative size keeps the current bitmap untouched.
        If w > 0 AndAlso h > 0 Then
            DisposeImage()
            IMG = New System.Drawing.Bitmap(w, h)
        End If
    End Sub
    Public Sub DisposeImage()
        If IsNothing(IMG) = False Then
            IMG.Dispose()
            IMG = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing while no bitmap exists; the caller frees the result with DisposeGraphics.
    ''' </summary>
    Public Function GetGraphics()
        Dim gr As Drawing.Graphics
        If IsNothing(IMG) = False Then
            gr = Drawing.Graphics.FromImage(IMG)
        Else
            gr = Nothing
        End If
        Return gr
    End Function
    ''' <summary>
    ''' ByRef lets the caller's variable be cleared as well.
    ''' </summary>
    Public Sub DisposeGraphics(ByRef gr As Drawing.Graphics)
        If IsNothing(gr) = False Then
            gr.Dispose()
            gr = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The scale is prepended after the translation, so a drawing point maps to point * ImageScale
    ''' + ImageOffset.
    ''' </summary>
    Public Sub SetTransform(ByRef gr As Drawing.Graphics, DisplaySet As DisplaySet)
        gr.TranslateTransform(DisplaySet.ImageOffset.X, DisplaySet.ImageOffset.Y)
        gr.ScaleTransform(DisplaySet.ImageScale, DisplaySet.ImageScale)
    End Sub
    Public Overridable Sub Paint(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As Drawing.Graphics, DisyplaySet As DisplaySet)

    End Sub

    Public Overridable Sub Paint(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As Drawing.Graphics, Offset As Drawing.Point, Scale As Single)

    End Sub

End Class
