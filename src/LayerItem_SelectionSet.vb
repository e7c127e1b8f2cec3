' Outlines the current DousenzuLayout selection. For each selected row, position, size and
' rotation are read from columns that depend on its table, then passed to Layout.GetGripPoints. A
' frame is drawn only for positive width and height, but grips are drawn for every selection, so a
' DousenPoint shows grips alone.
Imports System.Drawing.Drawing2D

''' <summary>
''' Draws a frame, eight grips and the rotation grip for each selected Shape, Text, Dousen, DousenPoint or Legend row.
''' </summary>
Public Class LayerItem_SelectionSet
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

        gr.SmoothingMode = SmoothingMode.AntiAlias

        Dim PBL As New System.Drawing.Pen(Brushes.Black)
        Dim SB0 As New System.Drawing.SolidBrush(Drawing.Color.Empty)

        Dim EX As Single, EY As Single, EW As Single, EH As Single, ER As Single

        Dim MainFont As Font = Nothing
        Dim HT As New Hashtable

        SB0.Color = Drawing.Color.DodgerBlue
        PBL.Color = Drawing.Color.DodgerBlue
        ' Pen width and grip size shrink as Scale grows: at Scale 2 the pen is 1.5 units and the
        ' grip radius is 4.
        PBL.Width = 3 / DisplaySet.Scale


        Dim DR As DataRow
        Dim GripSize As Single = 8 / DisplaySet.Scale

        For Each SSet As DousenzuLayout.SelectionSet In StartUp.MSP.DSZ.Layout.ArySelectionSet
            EW = 0
            EH = 0
            ' Size and rotation are reset on each pass. Only Shape and Text set ER, so the other
            ' kinds of selection get rotation 0.
            ER = 0
            DR = SSet.DR

            Dim GPS() As PointF

            Select Case DR.Table.TableName
                Case "Shape"
                    EX = DR.Item("Shape_X")
                    EY = DR.Item("Shape_Y")
                    EW = DR.Item("Shape_Width")
                    EH = DR.Item("Shape_Height")
                    ER = DR.Item("Shape_Rotation")
                Case "Text"
                    EX = DR.Item("Text_X")
                    EY = DR.Item("Text_Y")
                    EW = DR.Item("Text_Width")
                    EH = DR.Item("Text_Height")
                    ER = DR.Item("Text_Rotation")
                Case "Dousen"
                    ' A Dousen row whose X is still DBNull gets its bounds filled by SetDousenRect
                    ' first. Reading X before that would fail when DBNull is converted to Single.
                    If IsDBNull(DR.Item("X")) Then
                        StartUp.MSP.DSZ.Dousen.SetDousenRect(DR.Item("ID").ToString)
                    End If
                    EX = DR.Item("X")
                    EY = DR.Item("Y")
                    EW = DR.Item("Width")
                    EH = DR.Item("Height")
                Case "DousenPoint"
                    EX = DR.Item("X")
                    EY = DR.Item("Y")
                    EW = 0
                    EH = 0
                Case "Legend"
                    EX = DR.Item("Legend_X")
                    EY = DR.Item("Legend_Y")
                    EW = DR.Item("Legend_Width")
                    EH = DR.Item("Legend_Height")
            End Select

            GPS = StartUp.MSP.DSZ.Layout.GetGripPoints(EX, EY, EW, EH, ER, DisplaySet)
            If EW > 0 AndAlso EH > 0 Then
                '枠線を描く
                PBL.Color = Drawing.Color.DodgerBlue
                PBL.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                ' The frame is the unrotated rectangle even when ER is not zero; only the grip
                ' points receive the rotation.
                gr.DrawRectangle(PBL, EX, EY, EW, EH)
            End If

            'グリップを描く
            PBL.Color = Drawing.Color.White
            ' GetGripPoints must return at least nine points; the ninth is the rotation grip.
            For I1 As Integer = 0 To 8
                ' Each grip is a blue disc with a white rim drawn by the scaled pen, surrounded by
                ' a silver ring one unit wider drawn with Pens.Silver.
                gr.FillEllipse(SB0, GPS(I1).X - GripSize, GPS(I1).Y - GripSize, GripSize * 2, GripSize * 2)
                gr.DrawEllipse(PBL, GPS(I1).X - GripSize, GPS(I1).Y - GripSize, GripSize * 2, GripSize * 2)
                gr.DrawEllipse(Pens.Silver, GPS(I1).X - (GripSize + 1), GPS(I1).Y - (GripSize + 1), (GripSize + 1) * 2, (GripSize + 1) * 2)
            Next

            ' The second pass refills each disc in blue. This covers the inner half of each white
            ' rim, so only a thin white edge remains.
            For I1 As Integer = 0 To 8
                gr.FillEllipse(SB0, GPS(I1).X - GripSize, GPS(I1).Y - GripSize, GripSize * 2, GripSize * 2)
            Next

            If Not IsNothing(MainFont) Then MainFont.Dispose()
            MainFont = Nothing
        Next

        PBL.Dispose()
        PBL = Nothing
        SB0.Dispose()
        SB0 = Nothing
    End Sub

End Class
