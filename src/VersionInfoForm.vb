''' <summary>
''' バージョン情報（アプリケーション名とバージョン）
''' </summary>
Public Class VersionInfoForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' Title and version sit on two lines of a single label. The version dialog test finds the
        ' assembly title and the version string inside this text.
        Dim lblInfo As New Label() With {.Location = New Point(16, 16), .Size = New Size(288, 48),
            .Text = General.GetTitle(True) & vbCrLf & "バージョン " & General.GetVersion()}
        ' Setting DialogResult to OK lets the button close the modal dialog without a handler.
        ' AcceptButton gives Enter the same effect.
        Dim btnOK As New Button() With {.Location = New Point(220, 72), .Size = New Size(84, 28),
            .Text = "OK", .DialogResult = DialogResult.OK}
        Controls.Add(lblInfo)
        Controls.Add(btnOK)
        AcceptButton = btnOK
        ' Every control is placed at a fixed position, so the client size is fixed too and the
        ' border does not allow resizing.
        ClientSize = New Size(320, 112)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "バージョン情報"
    End Sub
End Class
