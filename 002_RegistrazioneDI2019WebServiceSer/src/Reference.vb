Imports System.CodeDom.Compiler
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' Handlers with this signature run when an asynchronous VerificaLicenza request completes.
''' </summary>
<GeneratedCode("System.Web.Services", "4.7.3062.0")>
Public Delegate Sub VerificaLicenzaCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaLicenzaCompletedEventArgs)

''' <summary>
''' Client of the activation service: the caller gives the service's address through Url.
''' </summary>
<GeneratedCode("System.Web.Services", "4.7.3062.0"),
 WebServiceBinding(Name:="ServizioAttivazioniSoap", [Namespace]:="http://tempuri.org/")>
Partial Public Class ServizioAttivazioni
    Inherits SoapHttpClientProtocol

    ''' <summary>
    ''' Raised from the completion callback of VerificaLicenzaAsync; handlers read the service's
    ''' answer through the event args' Result.
    ''' </summary>
    Public Event VerificaLicenzaCompleted As VerificaLicenzaCompletedEventHandler

    ''' <summary>
    ''' Makes a wrapped, literal SOAP document call: the request element wraps CodiceLicenza and the
    ''' reply wraps one Boolean.
    ''' </summary>
    <SoapDocumentMethod("http://tempuri.org/VerificaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function VerificaLicenza(ByVal CodiceLicenza As String) As Boolean
        ' Invoke blocks until the service answers and throws if the call fails or the service
        ' returns a SOAP fault.
        Dim results() As Object = Me.Invoke("VerificaLicenza", New Object() {CodiceLicenza})
        Return CType(results(0), Boolean)
    End Function

    Public Sub VerificaLicenzaAsync(ByVal CodiceLicenza As String)
        ' Starts the call without blocking and passes Nothing as user state, so handlers always
        ' see Nothing as UserState.
        Me.InvokeAsync("VerificaLicenza", New Object() {CodiceLicenza}, AddressOf Me.OnVerificaLicenzaOperationCompleted, Nothing)
    End Sub

    Private Sub OnVerificaLicenzaOperationCompleted(ByVal arg As Object)
        Dim invokeArgs As InvokeCompletedEventArgs = CType(arg, InvokeCompletedEventArgs)
        ' Copies the results, error, cancellation flag and user state into the typed args, so
        ' handlers get the answer as a Boolean.
        RaiseEvent VerificaLicenzaCompleted(Me, New VerificaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
    End Sub

End Class

''' <summary>
''' Result is the service's answer to VerificaLicenza.
''' </summary>
<GeneratedCode("System.Web.Services", "4.7.3062.0")>
Partial Public Class VerificaLicenzaCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Stored as is and converted only when Result is read, since a failed or cancelled call
        ' may have no answer.
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Boolean
        Get
            ' Throws if the call failed or was cancelled, so the Boolean below is read only after
            ' a successful call.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), Boolean)
        End Get
    End Property

End Class
