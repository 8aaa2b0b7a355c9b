' Stand-in for the activation (licence) server, which is not rebuilt: listens on 127.0.0.1 at the
' port given as argument and answers every VerificaLicenza with False, whatever it is sent.
Imports System.Net
Imports System.Text

Public Module ServizioAttivazioniFinto

    Private Const Risposta As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><VerificaLicenzaResponse xmlns=""http://tempuri.org/""><VerificaLicenzaResult>false</VerificaLicenzaResult></VerificaLicenzaResponse></soap:Body></soap:Envelope>"

    Public Sub Main(ByVal args() As String)
        Dim server As New HttpListener
        server.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        server.Start()
        Do
            Dim richiesta As HttpListenerContext = server.GetContext()
            Dim dati() As Byte = Encoding.UTF8.GetBytes(Risposta)
            richiesta.Response.ContentType = "text/xml; charset=utf-8"
            richiesta.Response.OutputStream.Write(dati, 0, dati.Length)
            richiesta.Response.Close()
        Loop
    End Sub

End Module
