Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Runs clsStampaModelloOrdinario end to end on databases built by Ambiente and checks the printed
''' PDF's text sheet by sheet. SoloDestinatari empties the module tables, so after the two shared
''' sheets each page belongs to a single recipient. Stampa then drops those two pages, so a test can
''' index recipients from zero. Each print writes to a fresh folder, while the error log and the
''' signal file sit in shared folders that the assembly's serial run keeps from overlapping.
''' </summary>
Public Class OpzioniTests

    ' The model of Ambiente without modules: sheets 1 and 2, then sheet 3 for each recipient.
    Private Function SoloDestinatari() As String
        Dim Db = ModelloDiProva()
        For Each Tabella In {"G1", "G2", "G3", "H", "L"}
            Esegui(Db, "DELETE FROM " & Tabella)
        Next
        Return Db
    End Function

    ''' <summary>
    ''' In these tests, Progressivo 0 prints both recipients, Campo names the sort column and a
    ''' non-empty Valore filters on it; Skip(2) drops sheets 1 and 2, leaving one page per recipient
    ''' in print order.
    ''' </summary>
    Private Function Stampa(Db As String, Progressivo As Long, Campo As String, Valore As String) As String()
        Dim Uscita = NuovaCartella()
        Dim Classe As New clsStampaModelloOrdinario
        Classe.IniziaStampa(Modelli, "1", Db, "AZ1", Progressivo, Campo, Valore)
        Classe.StampaDefinitivamente("Modello", Uscita, True)
        Return Pagine(Path.Combine(Uscita, "Modello.pdf")).Skip(2).ToArray()
    End Function

    <Fact>
    Public Sub IniziaStampa_SceglieEOrdinaIDestinatari()
        Dim Db = SoloDestinatari()
        ' One recipient only.
        Dim Fogli = Stampa(Db, 2, "PROGRESSIVO", "")
        Assert.Single(Fogli)
        Assert.Contains("BIANCHI", Fogli(0))
        ' Ordered by surname.
        Fogli = Stampa(Db, 0, "COGNOME", "")
        Assert.Contains("BIANCHI", Fogli(0))
        Assert.Contains("VERDI", Fogli(1))
        ' A column name with other characters falls back to PROGRESSIVO.
        Fogli = Stampa(Db, 0, "COGNOME DESC", "")
        Assert.Contains("VERDI", Fogli(0))
        Assert.Contains("BIANCHI", Fogli(1))
        ' Only the recipients whose sort column equals the value.
        Fogli = Stampa(Db, 0, "COGNOME", "VERDI")
        Assert.Single(Fogli)
        Assert.Contains("VERDI", Fogli(0))
    End Sub

    <Fact>
    Public Sub ModelloMancante_NessunaPaginaNeFile()
        Dim Cartella = NuovaCartella()
        ' Only sheets 1 to 12 are copied, while ModalitaProva shows that the model prints 13, so
        ' IniziaStampa must answer False here.
        For Foglio = 1 To 12
            File.Copy(Path.Combine(Modelli, Foglio & ".pdf"), Path.Combine(Cartella, Foglio & ".pdf"))
        Next
        Dim Uscita = NuovaCartella()
        Dim Classe As New clsStampaModelloOrdinario

        Assert.False(Classe.IniziaStampa(Cartella, "1", SoloDestinatari(), "AZ1"))
        ' ChiudendoIMessaggi closes any message box that the incomplete model opens, so the test
        ' cannot hang on it; the empty folder shows that nothing was written.
        ChiudendoIMessaggi(Sub() Classe.StampaDefinitivamente("Modello", Uscita, True))

        Assert.Empty(Directory.GetFiles(Uscita))
    End Sub

    <Fact>
    Public Sub StampaDefinitivamente_NonSovrascriveMai()
        Dim Db = SoloDestinatari()
        Esegui(Db, "DELETE FROM D WHERE PROGRESSIVO = 2")
        Dim Uscita = NuovaCartella()
        File.WriteAllText(Path.Combine(Uscita, "Modello.pdf"), "gia' qui")

        ' The existing Modello.pdf and then the first copy push the two runs to Copia(1) and
        ' Copia(2) in turn; page index 2 is the recipient's sheet 3.
        For Volta = 1 To 2
            Dim Classe As New clsStampaModelloOrdinario
            Classe.IniziaStampa(Modelli, "1", Db, "AZ1")
            Classe.StampaDefinitivamente("Modello", Uscita, True)
        Next

        Assert.Equal("gia' qui", File.ReadAllText(Path.Combine(Uscita, "Modello.pdf")))
        Assert.Contains("VERDI", Pagine(Path.Combine(Uscita, "Modello- Copia(1).pdf"))(2))
        Assert.Contains("VERDI", Pagine(Path.Combine(Uscita, "Modello- Copia(2).pdf"))(2))
    End Sub

    ' A NULL in a column that a sheet reads is logged; that slot stays blank and the rest prints.
    <Fact>
    Public Sub ValoreNullo_RegistratoESaltato()
        Dim Db = SoloDestinatari()
        Esegui(Db, "UPDATE D SET COGNOME = NULL, NOME = 'ANNA' WHERE PROGRESSIVO = 2")
        Dim Log = Path.Combine(Path.GetTempPath(), "GestioneERRORE.log")
        ' Only the lines that this print appends count, because the log in the temp folder keeps
        ' the lines of earlier runs.
        Dim Prima = If(File.Exists(Log), File.ReadAllLines(Log).Length, 0)

        Dim Fogli = Stampa(Db, 0, "PROGRESSIVO", "")

        Assert.Contains(File.ReadAllLines(Log).Skip(Prima), Function(Riga) Riga.Contains("DBNull"))
        Assert.Contains("VERDI", Fogli(0))
        Assert.Contains("ANNA", Fogli(1))
        ' Recipient 2 prints after VERDI, so this shows that its NULL slot stays blank instead of
        ' keeping the previous recipient's surname.
        Assert.DoesNotContain("VERDI", Fogli(1))
    End Sub

    ' With CU2019.sln in the startup folder, every sheet once with placeholder values.
    <Fact>
    Public Sub ModalitaProva_OgniFoglioSenzaDati()
        Dim Segnale = Path.Combine(Application.StartupPath, "CU2019.sln")
        Dim Uscita = NuovaCartella()
        File.WriteAllText(Segnale, "")
        Try
            Dim Classe As New clsStampaModelloOrdinario
            Assert.True(Classe.IniziaStampa(Modelli, "1", ModelloDiProva(), "AZ1"))
            Classe.StampaDefinitivamente("Prova", Uscita, True)
        Finally
            ' Deleted even when an assertion fails, because while it exists every later print from
            ' the same startup folder runs in test mode.
            File.Delete(Segnale)
        End Try

        Dim Fogli = Pagine(Path.Combine(Uscita, "Prova.pdf"))
        Assert.Equal(13, Fogli.Length)
        Assert.DoesNotContain(Fogli, Function(Foglio) Foglio.Contains("ACME") OrElse Foglio.Contains("VERDI"))
        For Foglio = 4 To 13
            Assert.Contains("XXXXXXXXXXXXXXXX", Fogli(Foglio - 1))
        Next
        Assert.Contains("76", Fogli(7))
        Assert.Contains("416", Fogli(12))
    End Sub
End Class
