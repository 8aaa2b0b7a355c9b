Imports System.CodeDom.Compiler
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' Handlers with this signature run when an asynchronous VerificaLicenza request completes.
''' </summary>
<GeneratedCode("System.Web.Services", "4.7.3062.0")>
Public Delegate Sub VerificaLicenzaCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaLicenzaCompletedEventArgs)
