''' <summary>
''' Wraps a rich text box and raises CommentChanged with its full text on every edit, including text
''' set through SetComment.
''' </summary>
Public Class ucZumen_Comment

    Public Event CommentChanged(sender As Object, e As String)

    Private Sub rtbComment_TextChanged(sender As Object, e As EventArgs) Handles rtbComment.TextChanged

        RaiseEvent CommentChanged(sender, rtbComment.Text)

    End Sub

    Public Sub SetComment(CommentText As String)

        rtbComment.Text = CommentText

    End Sub

End Class
