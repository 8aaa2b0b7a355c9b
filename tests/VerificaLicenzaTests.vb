Imports System.Threading
Imports RegistrazioneDI2019.WebServiceServizioAttivazioni

Public Class VerificaLicenzaTests

    <Test>
    Public Sub VerificaLicenzaAsync_RaisesTheHandlerWithTheRefusal()
        ' A background thread, because the fake server loops forever and would otherwise keep the
        ' test process from exiting.
        Dim server As New Thread(Sub() ServizioAttivazioniFinto.Main({"8732"})) With {.IsBackground = True}
        server.Start()
        ' There is no readiness signal from the listener, so a fixed pause gives it time to start.
        Thread.Sleep(1000)
        Dim risposta As VerificaLicenzaCompletedEventArgs = Nothing
        Dim fatto As New ManualResetEvent(False)
        Dim servizio As New ServizioAttivazioni With {.Url = "http://127.0.0.1:8732/"}
        AddHandler servizio.VerificaLicenzaCompleted, Sub(sender, e)
                                                          risposta = e
                                                          fatto.Set()
                                                      End Sub
        servizio.VerificaLicenzaAsync("ABC-123")
        ' The ten-second bound turns a missing reply into a failure instead of a hung test.
        Assert.IsTrue(fatto.WaitOne(10000))
        Assert.IsNull(risposta.Error)
        ' The fake server answers false to every request, so any licence code gives False.
        Assert.IsFalse(risposta.Result)
    End Sub

End Class
