' Outlines the current selection on the Kouteihyou layout. Item rows are measured with
' KouteihyouArea.GetRectangle, the same call the items layer paints with, so the frame fits the
' bar. Label rows and the point box use the rectangle stored in the selection. Grip points come
' from the layout's item or label variant, and frame and grips are drawn only when width and
' height are both positive.
Imports System.Drawing.Drawing2D

Public Class LayerItem_SelectionSet_Kouteihyou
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

        ' ER is never assigned in this method, so both grip calls receive rotation 0.
        Dim EX As Single, EY As Single, EW As Single, EH As Single, ER As Single

        Dim MainFont As Font = Nothing
        Dim HT As New Hashtable

        SB0.Color = Drawing.Color.DodgerBlue
        PBL.Color = Drawing.Color.DodgerBlue
        ' Pen width and grip radius are divided by Scale: at Scale 4 the pen is 0.75 units and the
        ' radius is 2.
        PBL.Width = 3 / DisplaySet.Scale


        Dim DR As DataRow
        Dim GripSize As Single = 8 / DisplaySet.Scale


        Dim H As MSP_HinagataInfo = StartUp.MSP.KTH.HinagataInfo
        Dim A As MSP_KouteihyouArea = StartUp.MSP.KTH.KouteihyouArea

        For Each SSet As MSP_KouteihyouArea.SelectionSet In StartUp.MSP.KTH.Layout.ArySelectionSet
            EW = 0
            EH = 0
            ' EW and EH are reset on each pass. A row from any other table leaves them at 0, so
            ' nothing is drawn for it.
            DR = SSet.DR

            ' GPS starts empty, so a selection with no table row gets a frame but no grips.
            Dim GPS() As PointF = {}
            If Not IsNothing(DR) Then
                Select Case DR.Table.TableName
                    Case "KouteiItems"
                        '行項目処理
                        Dim SR As Integer = DR.Item("StaffRowIndex")
                        Dim SC As Integer = DR.Item("ConcatRowCount")
                        Dim ST As Date = DR.Item("StartTime")
                        Dim ET As Date = DR.Item("EndTime")

                        Dim ER_Test As RectangleF
                        ER_Test = A.GetRectangle(SR, SC, ST, ET, H)
                        EX = ER_Test.X
                        EY = ER_Test.Y
                        EW = ER_Test.Width
                        EH = ER_Test.Height

                        GPS = StartUp.MSP.KTH.Layout.GetGripPoints_KouteiItem(EX, EY, EW, EH, ER, DisplaySet)
                    Case "KouteiLabels"
                        EX = SSet.Rect.X
                        EY = SSet.Rect.Y
                        EW = SSet.Rect.Width
                        EH = SSet.Rect.Height

                        GPS = StartUp.MSP.KTH.Layout.GetGripPoints_KouteiLabel(EX, EY, EW, EH, ER, DisplaySet)

                End Select
            Else
                ' When there is no row, only a PointBox selection is kept, framed by its stored
                ' rectangle; any other type is skipped.
                If SSet.Type = MSP_KouteihyouArea.SelectionType.PointBox Then
                    EX = SSet.Rect.X
                    EY = SSet.Rect.Y
                    EW = SSet.Rect.Width
                    EH = SSet.Rect.Height
                Else
                    Continue For
                End If

            End If

            If EW > 0 AndAlso EH > 0 Then
                '枠線を描く
                PBL.Color = Drawing.Color.DodgerBlue
                PBL.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                gr.DrawRectangle(PBL, EX, EY, EW, EH)

                'グリップを描く
                PBL.Color = Drawing.Color.White
                ' The number of grips follows what the layout returned. There is no second fill
                ' pass here, so the full white rim stays visible.
                For I1 As Integer = 0 To GPS.Length - 1
                    gr.FillEllipse(SB0, GPS(I1).X - GripSize, GPS(I1).Y - GripSize, GripSize * 2, GripSize * 2)
                    gr.DrawEllipse(PBL, GPS(I1).X - GripSize, GPS(I1).Y - GripSize, GripSize * 2, GripSize * 2)
                    gr.DrawEllipse(Pens.Silver, GPS(I1).X - (GripSize + 1), GPS(I1).Y - (GripSize + 1), (GripSize + 1) * 2, (GripSize + 1) * 2)
                Next

            End If


            If Not IsNothing(MainFont) Then MainFont.Dispose()
            MainFont = Nothing
        Next

        PBL.Dispose()
        PBL = Nothing
        SB0.Dispose()
        SB0 = Nothing
    End Sub

End Class
