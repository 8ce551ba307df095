Imports System.Windows.Forms

''' <summary>
''' Wraps calls to ZenvaNixData.ZenvaNixFunctions for registration checks, license details,
''' re-sending the activation mail and demo requests. Each call reads the stored username and the
''' encrypted password and customer ID through RegistryHelper, and decrypts them with
''' Common.SystemPassCode. Before each call it sets the allowed TLS versions through
''' SetProtocolSecurity, sends the fixed application credentials ahead of the user's values, and
''' disposes the functions object afterwards. When no username is stored, a method builds a local
''' "Not Registered" response instead of calling out. CheckRegistration also copies the customer ID
''' and the trial and disabled flags from the response into shared Common state.
''' </summary>
Public Class Data

    ''' <summary>
    ''' These application credentials are the first two arguments of every ZenvaNixFunctions call in
    ''' this class and are separate from the user's stored username and password.
    ''' </summary>
    Const App_Username As String = "administrator"
    Const App_Password As String = "<APP_PASSWORD>"

    Public Shared Function CheckRegistration() As ZenvaNixData.ZenvaNixLoginResponse

        Dim oZenvaNix As ZenvaNixData.ZenvaNixFunctions = Nothing
        Dim oReturnedData As ZenvaNixData.ZenvaNixLoginResponse = Nothing

        Try
            SetProtocolSecurity()

            oZenvaNix = New ZenvaNixData.ZenvaNixFunctions
            Dim Username As String = RegistryHelper.GetValue("Username")
            Dim Password As String = Common.DecryptString(RegistryHelper.GetValue("Password"), Common.SystemPassCode)


            ' Both registry values must be non-empty, or a Failed response is returned without
            ' calling ZenvaNixFunctions; the Finally block still disposes the object created
            ' above.
            If Username.Length = 0 Or Password.Length = 0 Then
                oReturnedData = New ZenvaNixData.ZenvaNixLoginResponse
                oReturnedData.Response = ZenvaNixData.ResponseValues.Failed
                oReturnedData.Reason = "Not Registered"
                oReturnedData.Password = ""
                Return oReturnedData
            End If

            ' -1 marks that no customer ID is stored. A stored ID selects the lookup by ID;
            ' otherwise the check goes by username and passes the password as it is stored in the
            ' registry, still encrypted.
            Dim CustID As Integer = -1
            If RegistryHelper.GetValue("CustID").ToString.Length <> 0 Then
                CustID = CInt(Common.DecryptString(RegistryHelper.GetValue("CustID"), Common.SystemPassCode))
            End If

            If (CustID >= 0) Then
                oReturnedData = oZenvaNix.CheckRegistrationByID(App_Username, App_Password, Username, CustID)
            Else
                oReturnedData = oZenvaNix.CheckRegistration(App_Username, App_Password, Username, RegistryHelper.GetValue("Password"))
            End If

            ' The session values are set only here. CShort narrows the ID, so a value above 32767
            ' raises an OverflowException in the handler below and leaves the session unchanged,
            ' while the response is still returned.
            Common.SessionCustomerId = CShort(oReturnedData.CustID)
            Common.IsTrialPeriod = oReturnedData.IsTrialPeriod
            Common.IsDisabled = oReturnedData.IsDisabled

        Catch ex As Exception
            ' Errors are shown to the user, not rethrown. If the failure came before a response
            ' was assigned, the function returns Nothing.
            MessageBox.Show(ex.Message)
        Finally
            oZenvaNix.Dispose()
        End Try


        Return oReturnedData

    End Function

    Public Shared Function GetLicenseDetails() As ZenvaNixData.ZenvaNixLicenseDetails

        Dim Username As String = RegistryHelper.GetValue("Username")
        Dim CustID As Integer
        Dim oReturnData As ZenvaNixData.ZenvaNixLicenseDetails

        ' The session username is taken from the registry only when none is set yet, even if the
        ' registry value is empty.
        If Common.SessionUsername.Length = 0 Then
            Common.SessionUsername = Username
        End If

        ' This path has no Try block, so any exception from decrypting, converting or the remote
        ' call reaches the caller.
        If Username <> "" Then
            CustID = CInt(Common.DecryptString(RegistryHelper.GetValue("CustID"), Common.SystemPassCode))
            SetProtocolSecurity()
            Dim oZenvaNix As New ZenvaNixData.ZenvaNixFunctions
            oReturnData = oZenvaNix.GetLicenseDetails(App_Username, App_Password, Username, CustID)
            oZenvaNix.Dispose()
        Else
            oReturnData = New ZenvaNixData.ZenvaNixLicenseDetails
            oReturnData.Response = ZenvaNixData.ResponseValues.Failed
            oReturnData.AccountStatus = "Not Registered"
        End If

        Return oReturnData

    End Function


    Public Shared Function RemailActivation() As ZenvaNixData.JALRARENCustomerResponse

        Dim oReturnData As ZenvaNixData.JALRARENCustomerResponse

        Dim Username As String = RegistryHelper.GetValue("Username")

        If Username <> "" Then
            Dim CustID As Integer = CInt(Common.DecryptString(RegistryHelper.GetValue("CustID"), Common.SystemPassCode))
            SetProtocolSecurity()
            Dim oZenvaNix As New ZenvaNixData.ZenvaNixFunctions
            ' The service's JALRARENCustomerResponse is returned as it is.
            oReturnData = oZenvaNix.RemailActivationMemo(App_Username, App_Password, Username, CustID)
            oZenvaNix.Dispose()
        Else
            oReturnData = New ZenvaNixData.JALRARENCustomerResponse
            oReturnData.Response = True
            oReturnData.Reason = "Not Registered"
        End If

        Return oReturnData

    End Function

    ''' <summary>
    ''' Results come back through the ByRef parameters. Password and CustID always take the returned
    ''' values. Response and Reason are set on both paths, and ReasonID only on failure.
    ''' </summary>
    Public Shared Sub SubmitDemoRequest(ByVal FirstName As String, _
                                        ByVal LastName As String, _
                                        ByVal CompanyName As String, _
                                        ByVal Email As String, _
                                        ByRef Password As String, _
                                        ByRef CustID As Integer, _
                                        ByRef Response As Boolean, _
                                        ByRef ReasonID As Short, _
                                        ByRef Reason As String)

        Dim oReturnValues As ZenvaNixData.JALRARENCustomerResponse

        SetProtocolSecurity()

        Dim oZenvaNix As New ZenvaNixData.ZenvaNixFunctions
        Dim RequestData As New ZenvaNixData.ZenvaNixDemoRequestData
        With RequestData
            .FirstName = FirstName
            .LastName = LastName
            .Company = CompanyName
            .Email = Email
        End With

        oReturnValues = oZenvaNix.SubmitDemoRequestData(App_Username, App_Password, RequestData)
        ' These are copied before Response is checked, so the caller gets them even when the
        ' request fails.
        CustID = oReturnValues.CustID
        Password = oReturnValues.Password

        If Not oReturnValues.Response Then
            CustID = oReturnValues.CustID
            Response = False
            ReasonID = CShort(oReturnValues.ReasonID)

            ' Reasons 1–3 map to fixed messages, and 0 and 4 append the service's own Reason after
            ' a line break. For example, ReasonID 2 gives the activation message. Any other value
            ' leaves Reason as the caller passed it.
            Select Case ReasonID
                Case 1
                    Reason = "You already have a ZenvaNix account running in trial mode using email address: " & Email & ".  Please contact technical support for further assistance."
                Case 2
                    Reason = "You must activate your demo account.  Please check your email for instructions."
                Case 3
                    Reason = "Your ZenvaNix account is already active."
                Case 0, 4
                    Reason = "Demo access request submission failed:" & vbNewLine & oReturnValues.Reason
            End Select
        Else
            Response = True
            Reason = "Your demo request has been submitted.  You will be receiving a registration email shortly."
        End If

        oZenvaNix.Dispose()

    End Sub

    ''' <summary>
    ''' This overwrites the process-wide ServicePointManager.SecurityProtocol, so it affects every
    ''' later connection in the process. Any exception from the assignment is swallowed, and the
    ''' caller continues with the previous setting.
    ''' </summary>
    Private Shared Sub SetProtocolSecurity()
        Try
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or
                                                              System.Net.SecurityProtocolType.Tls11 Or
                                                              System.Net.SecurityProtocolType.Tls12
        Catch ex As Exception

        End Try
    End Sub

End Class
