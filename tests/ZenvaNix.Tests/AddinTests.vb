Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The add-in's load, undo and redo, website and help, settings, login, licence and usage jobs,
''' through AddinModule as the host example loads it.
''' </summary>
Public Class AddinTests
    Inherits HostTest

    ''' <summary>
    ''' Reverses Common's string encryption with SystemPassCode, so a test can compare a stored or
    ''' session credential with the plain text it started from.
    ''' </summary>
    Private Shared Function Decrypt(value As String) As String
        Return Common.DecryptString(value, Common.SystemPassCode)
    End Function

    <Fact>
    Public Sub Load_WritesTheDefaults_ReadsTheStoredSession_AndHidesUndoAndRedo()
        StoreCredentials(User, Password)

        ' With no settings stored, the load opens no dialog at all.
        Assert.Empty(Dialogs.Drive(Sub() Start("ZIP")))

        ' Both settings read "False" afterwards although none was set, so the load writes these
        ' defaults when they are absent.
        Assert.Equal("False", RegistryHelper.GetValue("ShowInstructionsAtStartup"))
        Assert.Equal("False", RegistryHelper.GetValue("UseUndoAndRedoFeature"))
        Assert.Equal(User, Decrypt(Common.SessionUsername))
        Assert.Equal(Password, Decrypt(Common.SessionPassword))
        ' With UseUndoAndRedoFeature left False, the load hides both undo and redo buttons.
        Assert.False(Control("rbbUndo").Visible)
        Assert.False(Control("rbbRedo").Visible)
    End Sub

    <Fact>
    Public Sub Load_ShowsTheInstructionsWhenTheSettingAsks()
        ' Set before Start, so the load reads it and opens the instructions dialog, which is the
        ' only dialog shown.
        RegistryHelper.SetValue("ShowInstructionsAtStartup", "True")

        Assert.Equal({"ZenvaNix Instructions"}, Dialogs.Drive(Sub() Start("ZIP")))
    End Sub

    <Fact>
    Public Sub NewWorkbook_HidesUndoAndRedo()
        Start("ZIP")
        ' The four buttons are made visible first, so the asserts below show that the new-workbook
        ' event hides them rather than that they started hidden.
        CallPrivate(Addin, "ShowHideUndoButtons", True)
        CallPrivate(Addin, "ShowHideRedoButtons", True)

        Host.Perform("newworkbook")

        ' The event leaves the new workbook active under the host's first default name.
        Assert.Equal("Book1", Host.Application.ActiveWorkbook.Name)
        Assert.All({"rbbUndo", "cmbtnUndo", "rbbRedo", "cmbtnRedo"}, Sub(name) Assert.False(Control(name).Visible))
        ' The handler leaves the cursor at the default pointer.
        Assert.Equal(Excel.XlMousePointer.xlDefault, Host.Application.Cursor)
    End Sub

    <Fact>
    Public Sub WebsiteAndHelp_HandTheVendorsPagesToTheShell()
        Start("ZIP")

        ' Mono finds no opener to hand an address to, so the start fails and the add-in says so.
        Dim shown = Dialogs.Drive(Sub()
                                      Host.Perform("rbbWebsite")
                                      Host.Perform("cmbtnHelp")
                                  End Sub)

        ' One message per command, in the order the two commands were performed.
        Assert.Equal(2, shown.Count)
        ' The message names the method that failed, and the exception text after it varies, so
        ' only the prefix is compared.
        Assert.StartsWith("Unable To Complete Request: ZenvaNix.OpenWebsite: ", shown(0))
        Assert.StartsWith("Unable To Complete Request: ZenvaNix.OpenHelp: ", shown(1))
    End Sub

    <Fact>
    Public Sub Settings_OkSavesThem_RereadsTheUndoFeature_AndChecksForUpdates_CancelKeepsThem()
        Start("ZIP")

        Dim shown = Dialogs.Drive(Sub() Host.Perform("rbbSettings"),
                                  Sub(settings)
                                      Dialogs.Find(Of CheckBox)(settings, "chkUseUndoAndRedoFeature").Checked = True
                                      Dialogs.Find(Of CheckBox)(settings, "chkCheckForUpdate").Checked = True
                                      Dialogs.Press(settings, "OK")
                                  End Sub)

        ' Only the settings dialog is shown; the update check that OK sets off opens no dialog of
        ' its own.
        Assert.Equal({"ZenvaNix Settings"}, shown)
        Assert.Equal("True", RegistryHelper.GetValue("UseUndoAndRedoFeature"))
        Assert.Equal("False", RegistryHelper.GetValue("ShowInstructionsAtStartup"))
        ' OK rereads the setting into the add-in's private field as well as writing it to the
        ' registry.
        Assert.True(CBool(Member(Addin, "UseUndoAndRedoFeature")))
        ' One update check follows, because chkCheckForUpdate was ticked before OK.
        Assert.Equal(1, Addin.UpdateChecks)

        Dialogs.Drive(Sub() Host.Perform("cmbtnSettings"),
                      Sub(settings)
                          ' The second way in opens the same dialog, and the box starts ticked, so
                          ' the dialog reads the value saved above.
                          Assert.True(Dialogs.Find(Of CheckBox)(settings, "chkUseUndoAndRedoFeature").Checked)
                          Dialogs.Find(Of CheckBox)(settings, "chkUseUndoAndRedoFeature").Checked = False
                          Dialogs.Press(settings, "Cancel")
                      End Sub)

        ' Cancel throws away the unticking: the registry and the in-memory field both stay True.
        Assert.Equal("True", RegistryHelper.GetValue("UseUndoAndRedoFeature"))
        Assert.True(CBool(Member(Addin, "UseUndoAndRedoFeature")))
    End Sub

    <Fact>
    Public Sub Login_ChecksTheEmail_StoresTheCredentialsEncrypted_ThenTheLicenceCheckRefuses()
        Start("ZIP")

        ' Without a session the licence button opens the login form first; the third handler
        ' closes the error message from the first Login press.
        Dim shown = Dialogs.Drive(Sub() Host.Perform("rbbLicense"),
                                  Sub(login)
                                      ' An address with no valid form makes the first Login press
                                      ' show the e-mail message and keep the form open, so the
                                      ' second press with a valid user can succeed.
                                      Dialogs.Find(Of TextBox)(login, "txtEmail").Text = "not-an-address"
                                      Dialogs.Find(Of TextBox)(login, "txtPassword").Text = Password
                                      Dialogs.Press(login, "Login")
                                      Dialogs.Find(Of TextBox)(login, "txtEmail").Text = User
                                      Dialogs.Press(login, "Login")
                                  End Sub,
                                  Sub(message) Dialogs.Press(message, "OK"))

        ' No licence dialog follows: the licence server stand-in refuses every licence.
        Assert.Equal({"ZenvaNix Account Login", "Account Login: Please enter a valid e-mail address."}, shown)
        ' Both credentials are stored encrypted under Username and Password.
        Assert.Equal(User, Decrypt(RegistryHelper.GetValue("Username")))
        Assert.Equal(Password, Decrypt(RegistryHelper.GetValue("Password")))
        ' The session keeps the encrypted string exactly as stored, not the plain user name.
        Assert.Equal(RegistryHelper.GetValue("Username"), Common.SessionUsername)
    End Sub

    <Fact>
    Public Sub Login_Cancelled_StoresNothing()
        Start("ZIP")

        ' The data usage command also opens the login form when no session exists; Cancel closes
        ' it.
        Dim shown = Dialogs.Drive(Sub() Host.Perform("cmbtnDataUsage"), Sub(login) Dialogs.Press(login, "Cancel"))

        Assert.Equal({"ZenvaNix Account Login"}, shown)
        ' Cancel stores nothing, so the registry value and the session user both stay empty
        ' strings.
        Assert.Equal("", RegistryHelper.GetValue("Username"))
        Assert.Equal("", Common.SessionUsername)
    End Sub

    <Fact>
    Public Sub License_ShowsTheRefusedLicence_ThePlanAndTheFeeds_AndLogsOut()
        Start("ZIP")
        LogIn(User, Password)
        ' Even when logged in, the licence command opens no dialog, because the licence check
        ' refuses.
        Assert.Empty(Dialogs.Drive(Sub() Host.Perform("cmbtnLicense")))

        ' Behind the licence check, as ShowLicense goes on.
        Using dialog As New frmLicenseInformation
            ' LoadLicenseDetails fills the labels without the form being shown, so they can be
            ' read directly.
            dialog.LoadLicenseDetails()
            Assert.Equal("Dana", Dialogs.Find(Of Label)(dialog, "txtFirstName").Text)
            ' The status reports that no licence was granted, yet the name, e-mail, plan and feeds
            ' below are still filled in.
            Assert.StartsWith("No licence", Dialogs.Find(Of Label)(dialog, "txtAccountStatus").Text)
            Assert.Equal(User, Dialogs.Find(Of Label)(dialog, "txtEmail").Text)
            Assert.Equal("Standard", Dialogs.Find(Of Label)(dialog, "txtDataPlan").Text)
            ' The feed list keeps the order in which the details give the feeds.
            Assert.Equal({"JALRARENZip4Data", "JALRARENCanadianData", "JALRARENTigerData"}, Dialogs.Find(Of ListBox)(dialog, "txtAvailableFeeds").Items.Cast(Of String)())

            ' The license form's handler presses Logout, and the second handler answers Yes to the
            ' confirmation that Logout asks for.
            Dim shown = Dialogs.Drive(Sub() dialog.ShowDialog(),
                                      Sub(license) Dialogs.Press(license, "Logout"),
                                      Sub(confirm) Dialogs.Press(confirm, "Yes"))

            ' Two dialogs: the license form and the logout confirmation.
            Assert.Equal(2, shown.Count)
        End Using
        ' Logout clears the session user and both stored credentials.
        Assert.Equal("", Common.SessionUsername)
        Assert.Equal("", RegistryHelper.GetValue("Username"))
        Assert.Equal("", RegistryHelper.GetValue("Password"))
    End Sub

    <Fact>
    Public Sub DataUsage_ShowsThePlanFigures_AndTheRequests()
        Start("ZIP")
        LogIn(User, Password)
        ' The data usage command also stops at the licence check without opening a dialog.
        Assert.Empty(Dialogs.Drive(Sub() Host.Perform("rbtDataUsage")))
        ' One ZIP+4 request is made straight through the service, so the usage has at least one
        ' request to list.
        Dim requested = New ZenvaNix.DataService.ZipData().GetZip4(User, Password, {"20500-0003"}, True)
        ' Read after that request, so TotalUsed already counts it.
        Dim usage = New ZenvaNix.DataService.Account().ReadUsage(User, Password, False)

        ' Behind the licence check, as ShowDataUsage goes on; the figures shown are those read
        ' before, so a second load shows what the first one read.
        Using dialog As New frmDataUsage
            ' Loading twice shows no message, and the checks below see the same figures as a
            ' single load.
            Assert.Empty(Dialogs.Drive(Sub()
                                           dialog.LoadUsageData()
                                           dialog.LoadUsageData()
                                       End Sub))
            ' The grid is a private field of the form, read through Member.
            Dim grid = CType(Member(dialog, "gvDataUsage"), DataGridView)
            ' One grid row per used request: TotalUsed rows.
            Assert.Equal(CInt(usage.TotalUsed), grid.Rows.Count)
            Assert.Equal("20500-0003", grid.Rows(grid.Rows.Count - 1).Cells("DataPoint").Value)
            Assert.Equal("Data Feed", grid.Columns("FeedName").HeaderText)
            ' The feed id column is kept in the grid but hidden, while the feed name column gets
            ' the heading "Data Feed".
            Assert.False(grid.Columns("FeedId").Visible)
            Assert.Equal("Standard (Monthly Subscription)", Dialogs.Find(Of Label)(dialog, "txtDataPlan").Text)
            ' The plan limit is 10000, so remaining is 10000 minus used; for example, 3 used shows
            ' "9997".
            Assert.Equal("10000", Dialogs.Find(Of Label)(dialog, "txtPlanLimit").Text)
            Assert.Equal(CStr(usage.TotalUsed), Dialogs.Find(Of Label)(dialog, "txtUsedTotal").Text)
            Assert.Equal(CStr(10000 - usage.TotalUsed), Dialogs.Find(Of Label)(dialog, "txtTotalRemaining").Text)
            Assert.Equal("Below are your data request statistics for " & usage.UsageRange, Dialogs.Find(Of Label)(dialog, "lblInformation").Text)
            ' The limit label matches the monthly plan shown in txtDataPlan.
            Assert.Equal("Monthly Limit", Dialogs.Find(Of Label)(dialog, "lblLimit").Text)
        End Using
    End Sub

End Class
