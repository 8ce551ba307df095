''' <summary>
''' The demo request: sends the user's details to the registration service and, once it is
''' accepted, stores what Data.CheckRegistration reads back (Username, Password and CustID,
''' encrypted with the session key).
''' </summary>
Public Class frmRegistration

    ''' <summary>
    ''' FirstRun: shown when the add-in starts for the first time.
    ''' </summary>
    Public Sub New(ByVal FirstRun As Boolean)
        InitializeComponent()
        If FirstRun Then lblInformation.Text = "Welcome to ZenvaNix! " & lblInformation.Text
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click
        If txtFirstName.Text.Trim.Length = 0 OrElse txtLastName.Text.Trim.Length = 0 OrElse Not Common.CheckEmail(txtEmail.Text.Trim) Then
            MessageBox.Show("Please enter your first and last name and a valid e-mail address.", "Demo Request", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Try
            Dim password As String = String.Empty, custID As Integer, response As Boolean, reasonID As Short, reason As String = String.Empty
            Data.SubmitDemoRequest(txtFirstName.Text.Trim, txtLastName.Text.Trim, txtCompany.Text.Trim, txtEmail.Text.Trim, password, custID, response, reasonID, reason)
            MessageBox.Show(reason, "Demo Request", MessageBoxButtons.OK, If(response, MessageBoxIcon.Information, MessageBoxIcon.Exclamation))
            If response Then
                RegistryHelper.SetValue("Username", Common.EncryptString(txtEmail.Text.Trim, Common.SystemPassCode))
                RegistryHelper.SetValue("Password", Common.EncryptString(password, Common.SystemPassCode))
                RegistryHelper.SetValue("CustID", Common.EncryptString(CStr(custID), Common.SystemPassCode))
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("ZenvaNix.SubmitDemoRequest: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
