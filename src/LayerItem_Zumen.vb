''' <summary>
''' Draws the floor image at the origin, stretched by the image set's separate X and Y scale
''' factors, after the base class has painted.
''' </summary>
Public Class LayerItem_Zumen
    Inherits LayerItemBase

    Public Sub New()

    End Sub
    Public Sub New(Name As String)

        MyBase.New(Name)

    End Sub

    Public Overrides Sub Paint(ByRef bgw As System.ComponentModel.BackgroundWorker, gr As System.Drawing.Graphics, DisplaySet As DisplaySet)

        MyBase.Paint(bgw, gr, DisplaySet)
        Dim FloorImgSet As clsImageSet = StartUp.MSP.DSZ.FloorImgSet
        If Not IsNothing(StartUp.MSP.DSZ.FloorImgSet) AndAlso Not IsNothing(FloorImgSet.IMG) Then

            ' For example, an 800×600 image with a scale of (0.5, 0.5) is drawn at 400×300.
            gr.DrawImage(FloorImgSet.IMG, 0, 0, FloorImgSet.IMG.Width * FloorImgSet.Scale.X, FloorImgSet.IMG.Height * FloorImgSet.Scale.Y)
        End If

    End Sub
End Class
