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
    
End Namespace
