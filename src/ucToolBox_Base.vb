''' <summary>
''' Resizes the control to fit its content: on Load, and whenever SetToolBoxSize is called, the
''' height is set to the bottom edge of the lowest visible child control.
''' </summary>
Public Class ucToolBox_Base : Inherits UserControl


    Private Sub ucToolBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        SetToolBoxSize()
    End Sub


    ''' <summary>
    '''   最下段のコントロールの位置からUserControl のサイズを決定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetToolBoxSize()


        Dim y As Integer = 0
        For Each ctl As Control In Me.Controls
            If ctl.Visible Then
                If y < ctl.Top + ctl.Height Then
                    y = ctl.Top + ctl.Height
                End If
            End If
        Next

        ' If no child control is visible, the height becomes 0.
        Height = y

    End Sub

End Class
