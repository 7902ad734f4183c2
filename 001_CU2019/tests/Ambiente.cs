using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Mono.Data.Sqlite;

// The print runs share the temp folder, whose page names go down to the second: one at a time.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace CU2019.Tests
{
    // A database made from the schema that ships with the program, pointed at by its settings.
    static class Ambiente
    {
        public static string NuovaCartella()
        {
            var nome = Path.Combine(Path.GetTempPath(), "cu2019-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(nome);
            return nome;
        }

        // Model 1 of company AZ1 with two recipients; recipient 1 has G1 modules 1 and 2, a G2 and
        // a G3 row for module 1, and one H and one L row. Model 2 has a recipient of its own.
        public static void ModelloDiProva()
        {
            var file = Path.Combine(NuovaCartella(), "CU2019.db");
            Program.StringaConnessione = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + file;
            Program.IDModello = 1;
            Program.CodiceAz = "AZ1";
            Program.CartellaModelli = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Modelli");
            Esegui(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Database", "CU2019.sql")));
            Esegui(@"INSERT INTO AB_AZIENDE (CodiceAz, CF, RS) VALUES ('AZ1', '01234567890', 'ACME SRL');
                     INSERT INTO AB_FRONTESPIZIO (ID, CodiceAz, TIPOINVIO) VALUES (1, 'AZ1', '1');
                     INSERT INTO D (ID, CodiceAz, PROGRESSIVO, CF, COGNOME) VALUES (1, 'AZ1', 1, 'VRDLCU80A01H501X', 'VERDI'),
                         (1, 'AZ1', 2, 'BNCNNA85B41F205Y', 'BIANCHI'), (2, 'AZ1', 1, 'ALTRO', 'ALTRO');
                     INSERT INTO G1 (ID, CodiceAz, PROGRESSIVO, MODULO, DB001001) VALUES (1, 'AZ1', 1, 1, 4001), (1, 'AZ1', 1, 2, 4002);
                     INSERT INTO G2 (ID, CodiceAz, PROGRESSIVO, MODULO, DB001511) VALUES (1, 'AZ1', 1, 1, 6511);
                     INSERT INTO G3 (ID, CodiceAz, PROGRESSIVO, MODULO, DF001801) VALUES (1, 'AZ1', 1, 1, 9001);
                     INSERT INTO H (ID, CodiceAz, PROGRESSIVO, MODULO, AU001001) VALUES (1, 'AZ1', 1, 1, 'H1');
                     INSERT INTO L (ID, CodiceAz, PROGRESSIVO, MODULO, LB001001) VALUES (1, 'AZ1', 1, 1, 'L1');
                     INSERT INTO _TCANNOTAZIONI (CODICE, DESCRIZIONE) VALUES ('AA', 'Prima'), ('AB', 'Seconda');");
        }

        public static void Esegui(string sql)
        {
            var stringa = Program.StringaConnessione;
            using (var db = new SqliteConnection(stringa.Substring(stringa.IndexOf("Data Source="))))
            {
                db.Open();
                using (var comando = new SqliteCommand(sql, db))
                    comando.ExecuteNonQuery();
            }
        }

        // Runs azione; each modal box that it opens is handed to risposta, then closed, or
        // answered by the button whose text risposta gives. Answers the boxes seen.
        public static List<Form> Modali(Action azione, Func<Form, string> risposta = null)
        {
            var viste = new List<Form>();
            using (var orologio = new Timer { Interval = 300 })
            {
                orologio.Tick += (s, e) =>
                {
                    foreach (var modale in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        viste.Add(modale);
                        var testo = risposta?.Invoke(modale);
                        var pulsante = Discendenti(modale).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == testo);
                        if (pulsante != null)
                            pulsante.PerformClick();
                        else
                            modale.Close();
                    }
                };
                orologio.Start();
                azione();
            }
            return viste;
        }

        // The text of each page of a PDF, through pdftotext.
        public static string[] Pagine(string pdf)
        {
            var avvio = new System.Diagnostics.ProcessStartInfo("pdftotext", "-layout \"" + pdf + "\" -") { UseShellExecute = false, RedirectStandardOutput = true };
            using (var processo = System.Diagnostics.Process.Start(avvio))
            {
                var testo = processo.StandardOutput.ReadToEnd();
                processo.WaitForExit();
                return testo.TrimEnd('\f', '\n').Split('\f');
            }
        }

        static IEnumerable<Control> Discendenti(Control padre)
        {
            foreach (Control figlio in padre.Controls)
            {
                yield return figlio;
                foreach (var nipote in Discendenti(figlio))
                    yield return nipote;
            }
        }
    }
}
