''' <summary>
''' Checks the dialog's entries only when it closes with OK: the process caption must be filled, and
''' the start and end times, built on the meal service day from the hour and minute boxes, must lie
''' within the hinagata work time widened by one hour on each side. Each failed check shows a
''' message and cancels the close, so the dialog stays open for correction.
''' </summary>
Public Class frmSetKouteiItem
    Private Sub frmSetKouteiItem_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmSetKouteiItem_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim ShinQTimeMin As DateTime
        Dim ShinQTimeMax As DateTime
        Dim ThisTimeMin As DateTime
        Dim ThisTimeMax As DateTime

        'OK以外ならウィンドウを閉じる
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        If Me.txtKouteiCaption.Text = "" Then
            MessageBox.Show("工程内容が未設定です。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Cancel = True

            Exit Sub
        End If

        Dim HI As MSP_HinagataInfo = MSP.KTH.HinagataInfo

        '2024.5.16 Excelの出力範囲内であることをチェックする
        ' [10]で、適用範囲を作業時間(A14,A16,A18)+-1時間としているため
        ShinQTimeMin = HI.WorkTime_Start.AddHours(-1)
        ShinQTimeMax = HI.WorkTime_End.AddHours(1)

        Try
            ' Val turns non-numeric text into 0, so an empty box reads as hour 0; an hour of 25
            ' throws ArgumentOutOfRangeException, which is caught here.
            ThisTimeMin = New Date(HI.MealServiceDay.Year, HI.MealServiceDay.Month, HI.MealServiceDay.Day,
                                   Val(txtStartHour.Text), Val(txtStartMinute.Text), 0)
        Catch ex As Exception When TypeOf ex Is ArgumentOutOfRangeException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("開始時間を作業時間の範囲内にしてください。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Cancel = True

            Exit Sub
        End Try
        Try
            ThisTimeMax = New Date(HI.MealServiceDay.Year, HI.MealServiceDay.Month, HI.MealServiceDay.Day,
                                   Val(txtEndHour.Text), Val(txtEndMinute.Text), 0)
        Catch ex As Exception When TypeOf ex Is ArgumentOutOfRangeException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("終了時間を作業時間の範囲内にしてください。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Cancel = True

            Exit Sub
        End Try

        ' The start is checked only against the lower bound and the end only against the upper
        ' bound.
        If ThisTimeMin < ShinQTimeMin Then
            MessageBox.Show("開始時間を作業時間の範囲内にしてください。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Cancel = True

            Exit Sub
        End If
        If ThisTimeMax > ShinQTimeMax Then
            MessageBox.Show("終了時間を作業時間の範囲内にしてください。", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Cancel = True

            Exit Sub
        End If

    End Sub

End Class
