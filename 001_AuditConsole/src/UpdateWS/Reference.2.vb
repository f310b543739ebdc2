Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace UpdateWS

    ''' <summary>
    ''' Handler for the end of an asynchronous GetLatestVersion web service call, given the sending
    ''' proxy and the call's completion arguments.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub GetLatestVersionCompletedEventHandler(ByVal sender As Object, ByVal e As GetLatestVersionCompletedEventArgs)

End Namespace
