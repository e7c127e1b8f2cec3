''' <summary>
''' Groups fixed layer items for each drawing mode and returns them as arrays in back-to-front
''' order, either for the screen or for printing. Those arrays are composed by drawing each visible
''' layer's cached image, at the origin and without scaling, onto a supplied graphics or onto a new
''' bitmap. Errors during composition are shown in a message box and are not rethrown.
''' </summary>
Public Class LayerSetItem_Dousenzu
    Public Zumen As New LayerItem_Zumen 'レイヤセット(図面)
    Public BasePoint As New LayerItem_BasePoint 'レイヤセット(基点)
    Public Dousen As New LayerItem_Dousen 'レイヤセット(動線)
    Public Shape As New LayerItem_Shape 'レイヤセット(シェイプ)
    Public SelectionSet As New LayerItem_SelectionSet 'レイヤセット(選択配置物)
    Public Legend As New LayerItem_DousenzuLegend


    ''' <summary>
    ''' 内包する表示要素となるItemを配列で返します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetArrayContentItems() As LayerItemBase()

        ' The array order is the stacking order: the floor image sits at the bottom, then the
        ' shapes, then the remaining layers, with the selection set drawn last and therefore on
        ' top.
        Return {Zumen, Shape, BasePoint, Dousen, Legend, SelectionSet}

    End Function

    ''' <summary>
    ''' 印刷用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetArrayContentItems_forPrint() As LayerItemBase()

        ' The print version leaves out the selection set, so selection marks do not appear on
        ' paper.
        Return {Zumen, Shape, BasePoint, Dousen, Legend}

    End Function

    ''' <summary>
    ''' Each visible layer's image is drawn at its own pixel size; an exception stops the loop, so
    ''' the layers after it are not drawn.
    ''' </summary>
    Public Sub MargeImage(gr As Graphics, AryLy As LayerItemBase())


        Try

            For Each Ly In AryLy
                If Not IsNothing(Ly.IMG) AndAlso Ly.IsVisible Then
                    gr.DrawImage(Ly.IMG, 0, 0)
                End If


            Next
        Catch ex As Exception
            GC.Collect()
            MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The caller owns the returned bitmap. If the Bitmap constructor throws, Nothing is returned;
    ''' if composing fails, the partly drawn bitmap is still returned.
    ''' </summary>
    Public Function GetMargeImage(AryLy As LayerItemBase(), w As Integer, h As Integer) As Bitmap
        Dim bmp As Bitmap = Nothing
        Dim gr As Graphics = Nothing
        Try

            bmp = New Bitmap(w, h)
            gr = Graphics.FromImage(bmp)

            Call MargeImage(gr, AryLy)

        Catch ex As Exception
            GC.Collect()
            MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Only the Graphics object is released here; the bitmap is left for the caller.
            If Not IsNothing(gr) Then gr.Dispose() : gr = Nothing
        End Try
        Return bmp
    End Function
End Class


Public Class LayerSetItem_Kouteihyou
    Public HinagataInfo As New LayerItem_HinagataInfo
    Public KouteihyouItems As New LayerItem_KouteihyouItems
    Public KouteihyouLabels As New LayerItem_KouteihyouLabels
    Public SelectionSet_KTH As New LayerItem_SelectionSet_Kouteihyou
    Public Legend As New LayerItem_DousenzuLegend


    Public Function GetArrayContentItems() As LayerItemBase()

        ' The array order is also the drawing order here, with the selection set last so that it
        ' appears on top.
        Return {HinagataInfo, KouteihyouItems, KouteihyouLabels, SelectionSet_KTH}

    End Function

    ''' <summary>
    ''' 印刷用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetArrayContentItems_forPrint() As LayerItemBase()

        ' The selection set is again left out when printing.
        Return {HinagataInfo, KouteihyouItems, KouteihyouLabels}

    End Function

    ''' <summary>
    ''' Works the same way as the other layer set's version: visible cached images are drawn at the
    ''' origin in array order.
    ''' </summary>
    Public Sub MargeImage(gr As Graphics, AryLy As LayerItemBase())


        Try

            For Each Ly In AryLy
                If Not IsNothing(Ly.IMG) AndAlso Ly.IsVisible Then
                    gr.DrawImage(Ly.IMG, 0, 0)
                End If


            Next
        Catch ex As Exception
            GC.Collect()
            MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The caller owns the bitmap; it is Nothing only if creating it fails.
    ''' </summary>
    Public Function GetMargeImage(AryLy As LayerItemBase(), w As Integer, h As Integer) As Bitmap
        Dim bmp As Bitmap = Nothing
        Dim gr As Graphics = Nothing
        Try

            bmp = New Bitmap(w, h)
            gr = Graphics.FromImage(bmp)

            Call MargeImage(gr, AryLy)

        Catch ex As Exception
            GC.Collect()
            MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not IsNothing(gr) Then gr.Dispose() : gr = Nothing
        End Try
        Return bmp
    End Function

End Class


Public Class LayoutManager



End Class
