Imports System.IO

''' <summary>
''' ClickOnce's first-run UI and the registration service's calls (Data), against the service
''' stand-in: a licence server that refuses every registration, and a sign-up service.
''' </summary>
Public Class RegistrationTests
    Inherits HostTest

    ''' <summary>
    ''' Reads a registry value and decrypts it with SystemPassCode.
    ''' </summary>
    Private Shared Function Stored(name As String) As String
        Return Common.DecryptString(RegistryHelper.GetValue(name), Common.SystemPassCode)
    End Function

    <Fact>
    Public Sub FirstRun_RegistersADemoAccount_StartsExcel_ThenTheRefusedCheckAsksAgain()
        ' The start of Excel reaches the stand-in stubs/Excel.exe, which records the path it was started under.
        Dim stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs"))
        ' A fresh temporary file receives the path the program was started under, and its name is
        ' handed over through XDG_OPEN_LOG.
        Dim log = Path.GetTempFileName()
        ' The stubs directory is put first on PATH, so starting Excel by name finds the Excel.exe
        ' there.
        Environment.SetEnvironmentVariable("PATH", stubs & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", log)
        Start("ZIP")
        ' A stored field list for a feed, which the registration is later shown to clear.
        RegistryHelper.SetValue("JALRARENZip4Data", "last fields")

        ' The clickonce event opens the registration form; the third handler closes the
        ' confirmation message.
        Dim shown = Dialogs.Drive(Sub() Host.Perform("clickonce"),
                                  Sub(registration)
                                      Dialogs.Find(Of TextBox)(registration, "txtFirstName").Text = "Robin"
                                      Dialogs.Find(Of TextBox)(registration, "txtLastName").Text = "Hale"
                                      Dialogs.Find(Of TextBox)(registration, "txtCompany").Text = "Hale Freight"
                                      Dialogs.Find(Of TextBox)(registration, "txtEmail").Text = "robin@hale.example"
                                      Dialogs.Press(registration, "Submit")
                                  End Sub,
                                  Sub(message) Dialogs.Press(message, "OK"))

        Assert.Equal({"ZenvaNix Registration", "Demo Request: Your demo request has been submitted.  You will be receiving a registration email shortly."}, shown)
        ' The e-mail becomes the stored user name, with a generated 10-character password and a
        ' customer id above 1000.
        Assert.Equal("robin@hale.example", Stored("Username"))
        Assert.Equal(10, Stored("Password").Length)
        Assert.True(CInt(Stored("CustID")) > 1000)
        ' Registration turns the startup instructions on and empties the stored field list.
        Assert.Equal("True", RegistryHelper.GetValue("ShowInstructionsAtStartup"))
        Assert.Equal("", RegistryHelper.GetValue("JALRARENZip4Data"))
        ' Gives the started process time to write its log before the file is read.
        Threading.Thread.Sleep(500)
        ' One line: the full path of Excel.exe in the stubs directory, showing that it was found
        ' through PATH.
        Assert.Equal({Path.Combine(stubs, "Excel.exe")}, File.ReadAllLines(log))

        ' Registered, the check asks the licence server stand-in, which refuses: the form again.
        shown = Dialogs.Drive(Sub() Host.Perform("clickonce"), Sub(registration) Dialogs.Press(registration, "Close"))
        ' The second run shows only the form, with no message, and Close ends it.
        Assert.Equal({"ZenvaNix Registration"}, shown)
        ' CheckRegistration still gives the reason "Not Registered".
        Assert.Equal("Not Registered", Data.CheckRegistration().Reason)
        File.Delete(log)
    End Sub

    <Fact>
    Public Sub Registration_AsksForNamesAndAValidEmail()
        Start("ZIP")
        Using registration As New frmRegistration(False)
            Dim shown = Dialogs.Drive(Sub() registration.ShowDialog(),
                                      Sub(form)
                                          ' Only the e-mail is filled in, so Submit shows the
                                          ' message and leaves the form open for Close.
                                          Dialogs.Find(Of TextBox)(form, "txtEmail").Text = "robin@hale.example"
                                          Dialogs.Press(form, "Submit")
                                          Dialogs.Press(form, "Close")
                                      End Sub)
            Assert.Equal({"ZenvaNix Registration", "Demo Request: Please enter your first and last name and a valid e-mail address."}, shown)
        End Using
        ' A refused submission stores no user name.
        Assert.Equal("", RegistryHelper.GetValue("Username"))
    End Sub

    <Fact>
    Public Sub SubmitDemoRequest_IsAccepted_ThenRefusedForTheSameEmail()
        ' SubmitDemoRequest returns the password, customer id, response, reason id and reason
        ' through ByRef arguments.
        Dim password As String = Nothing, custID As Integer, response As Boolean, reasonID As Short, reason As String = Nothing

        Data.SubmitDemoRequest("Kim", "Ode", "Ode Co", "kim@ode.example", password, custID, response, reasonID, reason)
        Assert.True(response)
        Assert.Equal(10, password.Length)
        Dim first = custID

        ' The same e-mail in other letter case is refused with reason id 1, so the service
        ' compares e-mails without regard to case.
        Data.SubmitDemoRequest("Kim", "Ode", "Ode Co", "KIM@ode.example", password, custID, response, reasonID, reason)
        Assert.False(response)
        Assert.Equal(1, reasonID)
        ' The refusal leaves custID equal to the first request's id.
        Assert.Equal(first, custID)
        ' The reason quotes the e-mail exactly as it was sent.
        Assert.Equal("You already have a ZenvaNix account running in trial mode using email address: KIM@ode.example.  Please contact technical support for further assistance.", reason)
    End Sub

    <Fact>
    Public Sub RemailActivationAndLicenseDetails_AnswerForTheStoredCustomer()
        Start("ZIP")
        ' With no customer stored, both calls answer "Not Registered".
        Dim notRegistered = Data.RemailActivation()
        Assert.Equal("Not Registered", notRegistered.Reason)
        Assert.Equal("Not Registered", Data.GetLicenseDetails().AccountStatus)

        Dim password As String = Nothing, custID As Integer, response As Boolean, reasonID As Short, reason As String = Nothing
        Data.SubmitDemoRequest("Lee", "Park", "", "lee@park.example", password, custID, response, reasonID, reason)
        ' The user name and customer id are stored encrypted, as a registration would store them.
        RegistryHelper.SetValue("Username", Common.EncryptString("lee@park.example", Common.SystemPassCode))
        RegistryHelper.SetValue("CustID", Common.EncryptString(CStr(custID), Common.SystemPassCode))

        Dim remail = Data.RemailActivation()
        ' Resending the activation now succeeds and names the stored e-mail.
        Assert.True(remail.Response)
        Assert.Equal("The activation e-mail was sent again to lee@park.example", remail.Reason)

        Dim license = Data.GetLicenseDetails()
        ' The licence details still fail, with the status "Not Registered", because the licence is
        ' refused.
        Assert.Equal(ZenvaNixData.ResponseValues.Failed, license.Response)
        Assert.Equal("Not Registered", license.AccountStatus)
    End Sub

End Class
