Option Explicit On

''' <summary>
''' ライセンスのパスワード確認
''' </summary>
Public Class frmSecurityCheckPassword
    Public SEC As Security

    Public Sub New(ByVal IniDirectory As String)

        InitializeComponent()

        SEC = New Security(IniDirectory)

    End Sub

    ''' <summary>
    ''' 入力されたパスワードがライセンス情報（LIF/PWD）と一致した場合のみOKで閉じる
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' If there is no SID entry, an empty string is passed on to GetSecurityDates.
        Dim SecID As String = SEC.iniFile_Sec.ReadString("LIF", "SID", "")
        ' Element 1 of the returned dates is taken as the end date. It chooses the key that
        ' decrypts the stored password, so the typed text can match only under that same end date.
        Dim EndDate As Date = CDate(SEC.GetSecurityDates(SecID, Date.MinValue, Date.MaxValue)(1))
        Dim EncPassword As String = SEC.iniFile_Sec.ReadString("LIF", "PWD", "")

        ' When no PWD is stored, the check fails whatever is typed. On failure the form stays open
        ' and the text is selected so it can be typed again.
        If EncPassword <> "" AndAlso txtPassword.Text = SEC.DecryptString(EncPassword, SEC.GetEncryptWProtectKEY(EndDate)) Then
            Me.DialogResult = DialogResult.OK
        Else
            lblMessage.Text = "The password is incorrect."
            txtPassword.SelectAll()
            txtPassword.Focus()
        End If

    End Sub

End Class
