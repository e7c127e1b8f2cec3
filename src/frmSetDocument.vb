''' <summary>
''' Form class that handles its own Load event without further setup.
''' </summary>
Public Class frmSetDocument
    Private Sub frmSetDocument_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
