' Example caller of part 002: VerificaLicenza.exe <service url> <licence code>
Imports System.Threading
Imports RegistrazioneDI2019.WebServiceServizioAttivazioni

Module Esempio

    Sub Main(ByVal args() As String)
        Dim fatto As New ManualResetEvent(False)
        Dim servizio As New ServizioAttivazioni With {.Url = args(0)}
        AddHandler servizio.VerificaLicenzaCompleted, New VerificaLicenzaCompletedEventHandler(
            Sub(sender, e)
                Console.WriteLine(If(e.Error Is Nothing, CStr(e.Result), e.Error.Message))
                fatto.Set()
            End Sub)
        servizio.VerificaLicenzaAsync(args(1))
        ' Keeps Main alive until the completion handler runs, whether the call succeeded or
        ' failed; otherwise the process could exit before the asynchronous reply arrives.
        fatto.WaitOne()
    End Sub

End Module
