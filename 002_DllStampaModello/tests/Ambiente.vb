Imports System.IO
Imports System.Windows.Forms
Imports Mono.Data.Sqlite

' The print runs share the temp folder, whose page names go down to the second: one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A database made from the schema that ships with the library, and the printed PDF read back.
''' </summary>
Friend Module Ambiente
    Friend ReadOnly Cartella As String = AppDomain.CurrentDomain.BaseDirectory
    Friend ReadOnly Modelli As String = Path.Combine(Cartella, "Modelli")

    Friend Function NuovaCartella() As String
        Dim Nome = Path.Combine(Path.GetTempPath(), "cu2019-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Nome)
        Return Nome
    End Function

    ''' <summary>A new database file with the schema; answers its OLE DB connection string.</summary>
    Friend Function NuovoDatabase() As String
        Dim Stringa = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(NuovaCartella(), "CU2019.db")
        Esegui(Stringa, File.ReadAllText(Path.Combine(Cartella, "Database", "CU2019.sql")))
        Return Stringa
    End Function

    Friend Sub Esegui(Stringa As String, Sql As String, ParamArray Valori() As Object)
        Using Db As New SqliteConnection(Stringa.Substring(Stringa.IndexOf("Data Source=")))
            Db.Open()
            Using Comando As New SqliteCommand(Sql, Db)
                For Each Valore In Valori
                    Comando.Parameters.Add(New SqliteParameter With {.Value = Valore})
                Next
                Comando.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A row of Tabella from the pairs column, value (key columns included).</summary>
    Friend Sub Inserisci(Stringa As String, Tabella As String, ParamArray Coppie() As Object)
        Dim Colonne As New List(Of String)
        Dim Valori As New List(Of Object)
        For i = 0 To Coppie.Length - 1 Step 2
            Colonne.Add(CStr(Coppie(i)))
            Valori.Add(Coppie(i + 1))
        Next
        Esegui(Stringa, "INSERT INTO " & Tabella & " (" & String.Join(", ", Colonne) & ") VALUES (" &
               String.Join(", ", Colonne.Select(Function(c) "?")) & ")", Valori.ToArray())
    End Sub

    ''' <summary>
    ''' Model 1 of company AZ1: a cover, contacts and two recipients. Recipient 1 has G1 modules 1
    ''' and 2, a G2 and a G3 row for module 1 only, one H and one L row; recipient 2 has none.
    ''' Each sheet holds a value of its own: 4001 on sheet 4 of module 1, 4002 of module 2 ...
    ''' </summary>
    Friend Function ModelloDiProva() As String
        Dim Db = NuovoDatabase()
        Inserisci(Db, "AB_AZIENDE", "CodiceAz", "AZ1", "CF", "01234567890", "RS", "ACME SRL", "TEL_FAX", "0612345",
                  "EMAIL", "acme@example.it", "RCFRS", "", "RCF", "RSSMRA70A01H501U", "RCODICECARICA", "1",
                  "RCOGNOME", "ROSSI", "RNOME", "MARIO", "INTCF", "", "COMUNE", "ROMA", "PR", "RM", "CAP", "00100",
                  "INDIRIZZO", "VIA ROMA 1", "CODICEATTIVITA", "620100", "CODICESEDE", "001")
        Inserisci(Db, "AB_FRONTESPIZIO", "ID", 1, "CodiceAz", "AZ1", "TIPOINVIO", "1", "NG", 2, "NH", 1, "NL", 1,
                  "TIPO_IMPEGNO", "", "DATAIMPEGNO", "2019-03-05", "DATAFIRMA", "2019-03-07", "FIRMAST", "FIRMA1", "FIRMASTINT", "")
        Inserisci(Db, "CT", "ID", 1, "CodiceAz", "AZ1", "CELLULARE", "3331234567", "EMAIL", "ct@example.it",
                  "CODSEDEENTRATEL", "", "INTCF", "", "INTCODSEDEENTRATEL", "", "INTCELLULARE", "", "INTEMAIL", "")
        For Each Progressivo In {1, 2}
            Inserisci(Db, "D", "ID", 1, "CodiceAz", "AZ1", "PROGRESSIVO", Progressivo, "CF", "DSTCF00000000" & Progressivo,
                      "COGNOME", If(Progressivo = 1, "VERDI", "BIANCHI"), "NOME", "LUCA", "SESSO", "M", "DATANASCITA", "1980-01-02")
        Next
        For Each Modulo In {1, 2}
            Inserisci(Db, "G1", "ID", 1, "CodiceAz", "AZ1", "PROGRESSIVO", 1, "MODULO", Modulo,
                      "DB001001", 4000 + Modulo, "DB001261", 5000 + Modulo, "DB001431", 6000 + Modulo)
        Next
        Inserisci(Db, "G2", "ID", 1, "CodiceAz", "AZ1", "PROGRESSIVO", 1, "MODULO", 1, "DB001511", 6511,
                  "DB001572", 7001, "DC001001", "OTTO1", "DC001008", "100000000001")
        Inserisci(Db, "G3", "ID", 1, "CodiceAz", "AZ1", "PROGRESSIVO", 1, "MODULO", 1, "DF001801", 9001,
                  "DF001894", 10001, "DN001001", "UNDICI1", "DN001025", "VENTICINQUE")
        Inserisci(Db, "H", "ID", 1, "CodiceAz", "AZ1", "PROGRESSIVO", 1, "MODULO", 1, "AU001001", "DODICI1")
        Inserisci(Db, "L", "ID", 1, "CodiceAz", "AZ1", "PROGRESSIVO", 1, "MODULO", 1, "LB001001", "TREDICI1", "LB001416", "ULTIMO")
        Return Db
    End Function

    ''' <summary>Runs Azione, closing each modal box (a message) that it opens.</summary>
    Friend Sub ChiudendoIMessaggi(Azione As Action)
        Using Orologio As New Timer With {.Interval = 300}
            AddHandler Orologio.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.Close())
            Orologio.Start()
            Azione()
        End Using
    End Sub

    ''' <summary>The text of each page of a PDF, through pdftotext.</summary>
    Friend Function Pagine(Pdf As String) As String()
        Dim Avvio As New ProcessStartInfo("pdftotext", "-layout """ & Pdf & """ -") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using Processo = Process.Start(Avvio)
            Dim Testo = Processo.StandardOutput.ReadToEnd()
            Processo.WaitForExit()
            Return Testo.TrimEnd(ChrW(12), ChrW(10)).Split(ChrW(12))
        End Using
    End Function
End Module
