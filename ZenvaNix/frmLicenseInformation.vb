''' <summary>
''' Shows the signed-in account's license details in a dialog and lets the user log out or open
''' vendor web pages. A caller runs LoadLicenseDetails, which decrypts the session credentials held
''' in Common and reads the license and data usage through DataService.Account. It then fills the
''' text boxes and the feed list. OK, closing the form and logout hide the form instead of disposing
''' it, so the same instance can be shown again. Logout clears the credentials in both Common and
''' the registry.
''' </summary>
Public Class frmLicenseInformation

    Public Cancel As Boolean
    

    Public Sub LoadLicenseDetails()

        ' The wait cursor covers the remote calls, and the Finally block restores it even when a
        ' call throws.
        Me.Cursor = Cursors.WaitCursor

        Try

            ' Common keeps the session values encrypted, so they are decrypted with SystemPassCode
            ' before each service call.
            Dim sUsername As String = Common.DecryptString(Common.SessionUsername, Common.SystemPassCode)
            Dim sPassword As String = Common.DecryptString(Common.SessionPassword, Common.SystemPassCode)

            Dim objAccount As New DataService.Account

            Dim license As JALRAREN.Data.Entities.ZipData.License = objAccount.ReadLicense(sUsername, sPassword, Common.GetApplicationVersion())

            ' When no license comes back, every field keeps its previous contents.
            If Not license Is Nothing Then

                Me.txtFirstName.Text = license.FirstName
                Me.txtLastName.Text = license.LastName
                Me.txtCompany.Text = license.CompanyName
                ' The email box shows the login username rather than a value from the license.
                Me.txtEmail.Text = sUsername
                Me.txtAccountStatus.Text = license.Message

                ' Usage is read only after a license has been found.
                Dim usage As JALRAREN.Data.Entities.ZipData.DataUsage = objAccount.ReadUsage(sUsername, sPassword, False)

                Me.txtDataPlan.Text = usage.DataplanName

                'Load available feeds
                Dim arrFeeds As String() = Split(license.AvailableFeeds, ",")
                ' AvailableFeeds is comma-separated, so "A,B" adds two items. Items are added
                ' without clearing the list, so a second load repeats the entries.
                For i As Integer = 0 To UBound(arrFeeds)

                    Me.txtAvailableFeeds.Items.Add(arrFeeds(i))

                Next

            End If

        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click, cmdOK.Click
        ' Hiding keeps the instance and its loaded fields for the next time it is shown.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Hide()
    End Sub



    Private Sub frmLicenseInformation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Hide()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Me.Cursor = Cursors.WaitCursor
        Try
            ' This opens the page in the default browser, and any failure is shown to the user.
            System.Diagnostics.Process.Start("http://www.feedvendor.example/support/")
        Catch ex As Exception
            MessageBox.Show("ZenvaNix.OpenWebsite: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkManageAccount.LinkClicked
        Me.Cursor = Cursors.WaitCursor
        Try
            System.Diagnostics.Process.Start("http://www.feedvendor.example/")
        Catch ex As Exception
            MessageBox.Show("ZenvaNix.OpenWebsite: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogout.Click
        Try
            ' Answering No leaves both the session and the registry untouched.
            If MessageBox.Show("Are you sure you want to logout of your account?", "User Confirmation Required", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            ' Both the in-memory session and the stored registry values are cleared.
            Common.SessionUsername = ""
            Common.SessionPassword = ""

            RegistryHelper.SetValue("Username", "")
            RegistryHelper.SetValue("Password", "")

            Me.Hide()

        Catch ex As Exception
            MessageBox.Show("ZenvaNix.Logout: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
