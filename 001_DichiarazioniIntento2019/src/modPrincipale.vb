Module modPrincipale

    Public Base As New ADODB.Connection
    Public CodAnaAzienda As String
    Public RisultatoRicerca As String
    Public RisultatoRicerca1 As String

    ''' <summary>
    ''' Opens the database, shows frmRicerca for the table named by the first argument ("Modelli"
    ''' when none is given) and prints the chosen key, an empty line when nothing was chosen.
    ''' </summary>
    Sub Main(ByVal args() As String)

        Base.Open(ConfigurationManager.AppSettings("Base"))
        CodAnaAzienda = ConfigurationManager.AppSettings("CodAnaAzienda")

        Dim f As New frmRicerca
        f.CortruisciRicerca(If(args.Length > 0, args(0), "Modelli"))
        f.ShowDialog()

        Console.WriteLine(RisultatoRicerca)
        Base.Close()

    End Sub

End Module
