Imports System.Data.Odbc
Imports System.IO
Imports DichiarazioniIntento2019

' frmRicerca as modPrincipale joins it, on a database made from the shipped schema.
Public Class RicercaTests

    ''' <summary>
    ''' A fresh temporary SQLite file for each test, so rows inserted by one test never reach
    ''' another.
    ''' </summary>
    Private File As String
    Private Db As OdbcConnection

    <SetUp>
    Public Sub Prepara()
        File = Path.GetTempFileName()
        Db = New OdbcConnection("Driver=SQLite3;Database=" & File)
        Db.Open()
        ' Splits the schema on every semicolon, so a statement must not carry a semicolon inside a
        ' literal or a trigger body.
        For Each istruzione In IO.File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "schema.sql")).Split(";"c)
            If istruzione.Trim() <> "" Then Esegui(istruzione)
        Next
        ' Replaces the module-level connection and company code that frmRicerca reads, the same
        ' globals that modPrincipale.Main sets from the application settings.
        Base = New ADODB.Connection
        Base.Open("Driver=SQLite3;Database=" & File)
        ' The apostrophe puts a quote inside the company code; the Modelli test only passes if the
        ' form's query still picks that company's rows.
        CodAnaAzienda = "D'Amico"
    End Sub

    <TearDown>
    Public Sub Chiudi()
        Base.Close()
        Db.Close()
        IO.File.Delete(File)
    End Sub

    Private Sub Esegui(ByVal sql As String, ParamArray valori() As Object)
        Dim cmd As New OdbcCommand(sql, Db)
        For Each v In valori
            ' ODBC binds the ? placeholders by position, so the p0, p1… names only keep the
            ' parameters distinct; Nothing becomes DBNull.Value, which stores SQL NULL.
            cmd.Parameters.AddWithValue("p" & cmd.Parameters.Count, If(v, DBNull.Value))
        Next
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub Modello(ParamArray valori() As Object)
        ' Values go in the table's column order and there must be exactly ten, one for each
        ' placeholder.
        Esegui("INSERT INTO [AB_MODELLO] VALUES (?,?,?,?,?,?,?,?,?,?)", valori)
    End Sub

    Private Sub Destinatario(ParamArray valori() As Object)
        Esegui("INSERT INTO [ANA_DESTINATARI] VALUES (?,?,?,?,?)", valori)
    End Sub

    Private Function Apri(ByVal tabella As String) As frmRicerca
        Dim f As New frmRicerca
        f.CortruisciRicerca(tabella)
        ' Show rather than ShowDialog, so the test keeps control and can drive the form's controls
        ' directly.
        f.Show()
        Return f
    End Function

    Private Function Righe(ByVal f As frmRicerca) As String()
        ' Each shown row becomes its cell values joined by "|", which lets whole rows be compared
        ' as strings.
        Return f.rptcListaCerca.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToArray()
    End Function

    <Test>
    Public Sub Modelli_ListsTheCompanysFormsWithDefaultsAndCustomsMarker()
        Modello(1, "D'Amico", 5, 2019, "X", "Y", "Rossi", "Srl", "Mario", False)
        Modello(2, "Altra", 6, 2019, "Z", "W", "Verdi", Nothing, Nothing, False)
        Modello(3, "D'Amico", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Modello(4, "D'Amico", 7, 2020, "CF", "PI", "Neri", Nothing, "Anna", True)
        Dim f = Apri("Modelli")
        ' Model 2 belongs to another company and is left out; model 3's NULLs come back as 0 and
        ' 2019 with empty text, and model 4's True flag shows "*** DOGANA ***" in place of the
        ' name.
        Assert.AreEqual({
            "1|5|2019|X|Y|RossiSrl|Mario| 5 2019 X Y RossiSrl Mario",
            "3|0|2019||||| 0 2019    ",
            "4|7|2020||| *** DOGANA ***|| 7 2020    *** DOGANA *** "}, Righe(f))
        ' The first listed row is already selected when the form opens.
        Assert.AreEqual(0, f.rptcListaCerca.SelectedRows(0).Index)
        f.Close()
    End Sub

    <Test>
    Public Sub Destinatari_ListsInTaxCodeOrder()
        Destinatario("B", "2", "Verdi", Nothing, "Anna")
        Destinatario("A", Nothing, Nothing, "Alfa Spa", Nothing)
        Dim f = Apri("Destinatari")
        Assert.AreEqual({"A||Alfa Spa|| A  Alfa Spa ", "B|2|Verdi|Anna| B 2 Verdi Anna"}, Righe(f))
        f.Close()
    End Sub

    <Test>
    Public Sub Filter_FindsARecipientByTaxCodeAndOkReturnsIt()
        Destinatario("RSSMRA", "1", "Rossi", Nothing, "Mario")
        Destinatario("BNCLGU", "2", "Bianchi", Nothing, "Luigi")
        Dim f = Apri("Destinatari")
        f.txtFiltro.Text = "rssm"
        Assert.AreEqual(1, Righe(f).Length)
        f.txtFiltro.Text = ""
        Assert.AreEqual(2, Righe(f).Length)
        ' The fragment "rossi" matches a surname, not a tax code, so the filter reaches more than
        ' the first column.
        f.txtFiltro.Text = "rossi"
        ' OK returns the key of the selected row, here the first and only one left by the filter,
        ' and closes the form.
        f.cmdOk.PerformClick()
        Assert.AreEqual("RSSMRA", RisultatoRicerca)
        Assert.IsTrue(f.IsDisposed)
    End Sub

    <Test>
    Public Sub Ok_DoesNothingOnAnEmptyList()
        Dim f = Apri("Modelli")
        f.cmdOk.PerformClick()
        Assert.IsFalse(f.IsDisposed)
        f.Close()
    End Sub

    <Test>
    Public Sub Annulla_ReturnsNothingChosen()
        Modello(9, "D'Amico", 1, 2019, "X", Nothing, Nothing, Nothing, Nothing, False)
        Dim f = Apri("Modelli")
        ' Preset so the test proves Cancel clears it to "" rather than leaving the old value.
        RisultatoRicerca = "9"
        f.cmdCancel.PerformClick()
        Assert.AreEqual("", RisultatoRicerca)
        Assert.IsTrue(f.IsDisposed)
    End Sub

End Class
