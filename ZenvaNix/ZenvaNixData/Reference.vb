Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ZenvaNixData
    
    ''' <summary>
    ''' Handler for the finished asynchronous SubmitDemoRequestData call; e carries its result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub SubmitDemoRequestDataCompletedEventHandler(ByVal sender As Object, ByVal e As SubmitDemoRequestDataCompletedEventArgs)
    ''' <summary>
    ''' Client of the registration web service, in the form of a generated SOAP proxy. Its address
    ''' is the setting ZENVANIXDATA_SERVICE_URL (environment), by default the vendor's service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ZenvaNixFunctionsSoap", [Namespace]:="http://jalraren.example/ZenvaNixData/")>  _
    Partial Public Class ZenvaNixFunctions
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Url is resolved only once, here, so changing the environment variable later does not
        ''' affect instances that already exist; callers can still assign Url directly after
        ''' construction.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' If with two arguments falls back to the built-in address only when the variable is
            ' not set at all, because GetEnvironmentVariable returns Nothing in that case.
            Me.Url = If(Environment.GetEnvironmentVariable("ZENVANIXDATA_SERVICE_URL"), "https://webspace.example/ZenvaNixData/ZenvaNixFunctions.asmx")
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://jalraren.example/ZenvaNixData/CheckRegistration", RequestNamespace:="http://jalraren.example/ZenvaNixData/", ResponseNamespace:="http://jalraren.example/ZenvaNixData/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckRegistration(ByVal AppUsername As String, ByVal AppPassword As String, ByVal Username As String, ByVal Password As String) As ZenvaNixLoginResponse
            ' Invoke looks up the SOAP metadata by the method name passed in, so this string must
            ' stay equal to the name of the method carrying the attribute. The array elements
            ' become the wrapped request elements in order, so they must follow the parameter
            ' order.
            Dim results() As Object = Me.Invoke("CheckRegistration", New Object() {AppUsername, AppPassword, Username, Password})
            ' With the wrapped parameter style, the first element of the result array is the
            ' deserialized return value. A SOAP fault from the server is thrown by Invoke and
            ' never reaches this cast.
            Return CType(results(0), ZenvaNixLoginResponse)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://jalraren.example/ZenvaNixData/CheckRegistrationByID", RequestNamespace:="http://jalraren.example/ZenvaNixData/", ResponseNamespace:="http://jalraren.example/ZenvaNixData/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckRegistrationByID(ByVal AppUsername As String, ByVal AppPassword As String, ByVal Username As String, ByVal CustID As Integer) As ZenvaNixLoginResponse
            ' CustID is boxed into the argument array and sent as an integer element. The
            ' credential pair AppUsername and AppPassword comes first here, as in every call in
            ' this class.
            Dim results() As Object = Me.Invoke("CheckRegistrationByID", New Object() {AppUsername, AppPassword, Username, CustID})
            Return CType(results(0), ZenvaNixLoginResponse)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://jalraren.example/ZenvaNixData/GetLicenseDetails", RequestNamespace:="http://jalraren.example/ZenvaNixData/", ResponseNamespace:="http://jalraren.example/ZenvaNixData/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenseDetails(ByVal AppUsername As String, ByVal AppPassword As String, ByVal Username As String, ByVal CustID As Integer) As ZenvaNixLicenseDetails
            ' This follows the same positional pattern as CheckRegistrationByID, but the response
            ' is deserialized into ZenvaNixLicenseDetails rather than a login response.
            Dim results() As Object = Me.Invoke("GetLicenseDetails", New Object() {AppUsername, AppPassword, Username, CustID})
            Return CType(results(0), ZenvaNixLicenseDetails)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://jalraren.example/ZenvaNixData/RemailActivationMemo", RequestNamespace:="http://jalraren.example/ZenvaNixData/", ResponseNamespace:="http://jalraren.example/ZenvaNixData/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RemailActivationMemo(ByVal AppUsername As String, ByVal AppPassword As String, ByVal Username As String, ByVal CustID As Integer) As JALRARENCustomerResponse
            ' The call shares the argument layout of CheckRegistrationByID, but its result type is
            ' JALRARENCustomerResponse, whose Response is a Boolean rather than a ResponseValues.
            Dim results() As Object = Me.Invoke("RemailActivationMemo", New Object() {AppUsername, AppPassword, Username, CustID})
            Return CType(results(0), JALRARENCustomerResponse)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://jalraren.example/ZenvaNixData/SubmitDemoRequestData", RequestNamespace:="http://jalraren.example/ZenvaNixData/", ResponseNamespace:="http://jalraren.example/ZenvaNixData/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SubmitDemoRequestData(ByVal AppUsername As String, ByVal AppPassword As String, ByVal RequestData As ZenvaNixDemoRequestData) As JALRARENCustomerResponse
            ' RequestData is serialized as a nested element whose children are its four string
            ' properties.
            Dim results() As Object = Me.Invoke("SubmitDemoRequestData", New Object() {AppUsername, AppPassword, RequestData})
            Return CType(results(0), JALRARENCustomerResponse)
        End Function

    End Class

    ''' <summary>
    ''' XmlSerializer writes and reads enum values by member name. Renaming Success or Failed would
    ''' therefore break the exchange with the service, and an unknown name in a response makes
    ''' deserialization fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://jalraren.example/ZenvaNixData/")>  _
    Public Enum ResponseValues
        ''' <summary>
        ''' Success is the first member, so it is also the default value of a Response property that
        ''' is never assigned.
        ''' </summary>
        Success
        Failed
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://jalraren.example/ZenvaNixData/")>  _
    Partial Public Class ZenvaNixLoginResponse
        ''' <summary>
        ''' Properties are matched to response elements by name. Value-type properties such as
        ''' CustID, IsTrialPeriod and IsDisabled keep 0 or False when their element is absent.
        ''' </summary>
        Public Property Response As ResponseValues
        Public Property Reason As String
        Public Property Password As String
        Public Property CustID As Integer
        Public Property IsTrialPeriod As Boolean
        Public Property IsDisabled As Boolean
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://jalraren.example/ZenvaNixData/")>  _
    Partial Public Class ZenvaNixLicenseDetails
        ''' <summary>
        ''' AccountStatus is free text from the service. Only Response is typed as an outcome.
        ''' </summary>
        Public Property Response As ResponseValues
        Public Property AccountStatus As String
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://jalraren.example/ZenvaNixData/")>  _
    Partial Public Class JALRARENCustomerResponse
        ''' <summary>
        ''' Unlike the other response classes, the outcome here is a Boolean, and ReasonID carries a
        ''' numeric code alongside the Reason text.
        ''' </summary>
        Public Property Response As Boolean
        Public Property ReasonID As Integer
        Public Property Reason As String
        Public Property CustID As Integer
        Public Property Password As String
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://jalraren.example/ZenvaNixData/")>  _
    Partial Public Class ZenvaNixDemoRequestData
        ''' <summary>
        ''' Each property is sent as an element in the service namespace. A property left as Nothing
        ''' is omitted from the request.
        ''' </summary>
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Company As String
        Public Property Email As String
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Partial Public Class SubmitDemoRequestDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the raw array produced by the asynchronous invocation. Only element 0 is ever
        ''' read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly creates these arguments. The
        ''' base class keeps the exception, the cancellation flag and the caller's state for the
        ''' checks made in Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Reading Result is only meaningful after a call that finished without error or
        ''' cancellation.
        ''' </summary>
        Public ReadOnly Property Result() As JALRARENCustomerResponse
            Get
                ' If the call failed or was cancelled, this throws, because the base class wraps a
                ' stored error in a TargetInvocationException and reports a cancellation as an
                ' InvalidOperationException. Callers therefore never get a partial result.
                Me.RaiseExceptionIfNecessary
                ' The cast mirrors the one in the synchronous SubmitDemoRequestData, since the
                ' first element is the deserialized return value.
                Return CType(Me.results(0), JALRARENCustomerResponse)
            End Get
        End Property
    End Class

End Namespace
