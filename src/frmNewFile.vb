''' <summary>
''' On load, this form fills three autocomplete suggestion lists from the rows of
''' StartUp.MSP.SST.DT_Shisetsu. One list feeds the facility code box, one the name box and one the
''' address box. Typing in any of those boxes then suggests values from that table and completes
''' them inline.
''' </summary>
Public Class frmNewFile

    ''' <summary>
    ''' Each list serves one text box and is filled row by row in the load handler.
    ''' </summary>
    Private acsCode As New AutoCompleteStringCollection
    Private acsName As New AutoCompleteStringCollection
    Private acsAddress As New AutoCompleteStringCollection

    Private Sub frmNewFile_Load(sender As Object, e As EventArgs) Handles Me.Load

        txtShisetsuCode.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtShisetsuName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtAddress.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ' CustomSource limits each box to the list assigned to it below, rather than system
        ' sources such as file history.
        txtShisetsuCode.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtShisetsuName.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtAddress.AutoCompleteSource = AutoCompleteSource.CustomSource

        ' Each row adds one entry to each of the three lists, and a DBNull cell is added as an
        ' empty string.
        For Each dr As DataRow In StartUp.MSP.SST.DT_Shisetsu.Rows
            acsCode.Add(dr("施設コード").ToString)
            acsName.Add(dr("施設名").ToString)
            acsAddress.Add(dr("住所").ToString)
        Next

        Me.txtShisetsuCode.AutoCompleteCustomSource = acsCode
        Me.txtShisetsuName.AutoCompleteCustomSource = acsName
        Me.txtAddress.AutoCompleteCustomSource = acsAddress

    End Sub

    Public Sub LoadLanguage()

    End Sub


    Private Sub txtTop_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtBottom_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtSiteName_TextChanged(sender As Object, e As EventArgs) Handles txtShisetsuCode.TextChanged

    End Sub

    Private Sub txtSiteName2_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnOK.Click

    End Sub


    Private Sub frmNewFile_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing

        Select Case DialogResult
            Case DialogResult.OK

            Case Else

        End Select
    End Sub
End Class
