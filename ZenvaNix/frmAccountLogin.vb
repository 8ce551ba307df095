Public Class frmAccountLogin

    ''' <summary>
    ''' True once valid credentials were entered and stored.
    ''' </summary>
    Public Success As Boolean

    ''' <summary>
    ''' Stores the e-mail and password encrypted, in the registry and in the session, where
    ''' CheckReg and the service callers decrypt them.
    ''' </summary>
    Private Sub cmdLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLogin.Click
        If Not Common.CheckEmail(txtEmail.Text.Trim) Then
            MessageBox.Show("Please enter a valid e-mail address.", "Account Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If txtPassword.Text.Length = 0 Then
            MessageBox.Show("Please enter your password.", "Account Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Common.SessionUsername = Common.EncryptString(txtEmail.Text.Trim, Common.SystemPassCode)
        Common.SessionPassword = Common.EncryptString(txtPassword.Text, Common.SystemPassCode)
        RegistryHelper.SetValue("Username", Common.SessionUsername)
        RegistryHelper.SetValue("Password", Common.SessionPassword)

        Success = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
