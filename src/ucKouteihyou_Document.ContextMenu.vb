' Context-menu and timer handlers of the document control, working on the selection list held by
' MSP.KTH.Layout. Opening enables menu items from that list, Delete hands the list to the layout,
' and Copy swaps each selected label for a shifted copy. The wheel timer holds back a full redraw
' until scrolling pauses.
Partial Public Class ucKouteihyou_Document

    Private Sub timUpdate_Tick(sender As Object, e As EventArgs) Handles timUpdate.Tick
        ' Ticks are 100 ns units, so dividing by 10000 gives milliseconds. For example, a wheel
        ' event 300 ms ago is 3,000,000 ticks, which gives 300; with a limit of 200 that redraws
        ' once and stops the timer, so a burst of wheel steps costs one refresh.
        If CLng((Now.Ticks - _KTH_Layout.DisplaySet.LastMouseWheelDate.Ticks) / 10000) > _KTH_Layout.DisplaySet.MouseWheelUpdateMillSecond Then
            _KTH_Layout.RefreshKouteihyou()
            timUpdate.Enabled = False
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        '選択されているものがあるか？
        If MSP.KTH.Layout.ArySelectionSet.Length > 0 Then

            Select Case MSP.KTH.Layout.ArySelectionSet(0).Type
                Case MSP_KouteihyouArea.SelectionType.LabelItem
                    tsmnuCopy.Enabled = True

                Case Else
                    tsmnuCopy.Enabled = False

            End Select
            tsmnuDelete.Enabled = True

        Else
            tsmnuBringToFlont.Enabled = False
            tsmnuSendToBack.Enabled = False
            tsmnuCopy.Enabled = False
            tsmnuDelete.Enabled = False

        End If
    End Sub

    Private Sub tsmnuDelete_Click(sender As Object, e As EventArgs) Handles tsmnuDelete.Click
        MSP.KTH.Layout.DeleteSelectionSet()
    End Sub

    Private Sub tsmnuCopy_Click(sender As Object, e As EventArgs) Handles tsmnuCopy.Click
        CopySelectionSet()

    End Sub

    ''' <summary>
    ''' Each label row is duplicated 20 units right and down, and its entry is pointed at the
    ''' duplicate with a new rectangle and grips, so the copies end up selected. Other tables'
    ''' entries are kept unchanged.
    ''' </summary>
    Public Sub CopySelectionSet()
        Dim NewSelectionSet As MSP_KouteihyouArea.SelectionSet()
        ReDim NewSelectionSet(MSP.KTH.Layout.ArySelectionSet.Length - 1)
        For idx As Integer = 0 To MSP.KTH.Layout.ArySelectionSet.Length - 1
            Dim cntSelection As MSP_KouteihyouArea.SelectionSet = MSP.KTH.Layout.ArySelectionSet(idx)

            Select Case cntSelection.DR.Table.TableName
                Case "KouteiLabels"
                    Dim NewDR As DataRow
                    NewDR = MSP.KTH.KouteihyouLabels.CopyLabel(cntSelection.DR, New Drawing.SizeF(20, 20))
                    cntSelection.DR = NewDR
                    cntSelection.Rect = MSP.KTH.KouteihyouArea.GetKouteiLabelRect(cntSelection.DR, MSP.KTH.HinagataInfo)
                    Call MSP.KTH.Layout.SetSelectionGripPoints_KouteiLabel(cntSelection, MSP.KTH.Layout.DisplaySet)

                Case "KouteiItems"

            End Select
            NewSelectionSet(idx) = cntSelection

        Next

        MSP.KTH.Layout.ArySelectionSet = NewSelectionSet

        '表示更新
        MSP.KTH.Layout.RefreshKouteihyou()

    End Sub

End Class
