/*
 * xUnit tests that drive the real windows. Each test builds a fresh database through ApriModello
 * and shows the model window. It then works the controls and checks the DataSets and grids, and in
 * finally closes the CU windows and the model through Chiudi. The CU window is reached only
 * through the model's button, exactly as a user opens it.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace CU2019.Tests
{
    public class FinestreTests
    {
        /// <summary>
        /// An unbound grid counts 0 rows, just as a table that Fill left empty does.
        /// </summary>
        static int Righe(DataGridView griglia) => (griglia.DataSource as DataTable)?.Rows.Count ?? 0;

        /// <summary>
        /// Reads the first row, so it throws on an unbound or empty grid; use it only where a row
        /// is expected.
        /// </summary>
        static object Valore(DataGridView griglia, string colonna) => ((DataTable)griglia.DataSource).Rows[0][colonna];

        static frmModello ApriModello()
        {
            // A new temp database each time, so no test sees another test's rows.
            Ambiente.ModelloDiProva();
            var modello = new frmModello();
            modello.Show();
            return modello;
        }

        static void Chiudi(frmModello modello)
        {
            foreach (var cu in Application.OpenForms.OfType<frmCU>().ToList())
                cu.Close();
            // Without this, closing asks for confirmation, as Chiusura shows, and the box would
            // wait for an answer.
            modello.ControllaUscita = false;
            modello.Close();
        }

        // The CU of the recipient selected in the model window, module 1 of each quadro.
        static frmCU ApriCU(frmModello modello)
        {
            // Row 0 of D is VERDI, recipient 1, the one with G, H and L rows.
            modello.grdD.CurrentCell = modello.grdD.Rows[0].Cells[0];
            modello.cmdApriCU.PerformClick();
            // Single throws unless exactly one CU window is open.
            return Application.OpenForms.OfType<frmCU>().Single();
        }

        // The Load fills the six sections with the rows of the model of the settings.
        [Fact]
        public void Load_RiempieLeSeiSezioni()
        {
            var modello = ApriModello();
            try
            {
                // D counts 2 because the third recipient belongs to model 2. G1 counts 2 because
                // it has modules 1 and 2.
                Assert.Equal(new[] { 2, 2, 1, 1, 1, 1 }, new[] { modello.dsD, modello.dsG1, modello.dsG2, modello.dsG3, modello.dsH, modello.dsL }
                    .Select(ds => ds.Tables[0].Rows.Count));
                Assert.Equal(2, Righe(modello.grdD));
                Assert.Equal("VERDI", Valore(modello.grdD, "COGNOME"));
            }
            finally { Chiudi(modello); }
        }

        // Closing asks while ControllaUscita is true, and "No" keeps the window open.
        [Fact]
        public void Chiusura_ChiedeConfermaSoloSeControllaUscita()
        {
            var modello = ApriModello();
            // "No" answers the single box, and the window stays open; "Yes" on the second try
            // disposes it.
            Assert.Single(Ambiente.Modali(modello.Close, box => "No"));
            Assert.False(modello.IsDisposed);
            Assert.Single(Ambiente.Modali(modello.Close, box => "Yes"));
            Assert.True(modello.IsDisposed);

            modello = ApriModello();
            modello.ControllaUscita = false;
            // With the flag off, no box appears at all.
            Assert.Empty(Ambiente.Modali(modello.Close));
            Assert.True(modello.IsDisposed);
        }

        // The print button writes the model's merged PDF on the desktop.
        [Fact]
        public void Stampa_ScriveIlPdfDelModello()
        {
            var modello = ApriModello();
            var desktop = Ambiente.NuovaCartella();
            // The test expects the desktop path to be read from this variable, so the PDF lands in
            // the fresh folder that is checked below.
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop);
            try
            {
                // With G, H and L empty, only D's rows remain, so 4 pages are expected; the third
                // and fourth carry the two recipients.
                Ambiente.Esegui("DELETE FROM G1; DELETE FROM G2; DELETE FROM G3; DELETE FROM H; DELETE FROM L;");
                // With no risposta, any box that the print opens is closed.
                Ambiente.Modali(modello.cmdStampa.PerformClick);
            }
            finally
            {
                Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", null);
                Chiudi(modello);
            }
            var pdf = Path.Combine(desktop, "Modello_CU_2019.pdf");
            Assert.True(File.Exists(pdf));
            var fogli = Ambiente.Pagine(pdf);
            Assert.Equal(4, fogli.Length);
            Assert.Contains("VERDI", fogli[2]);
            Assert.Contains("BIANCHI", fogli[3]);
        }

        // Jobs 4 and 5: the CU opens on module 1; a module number shows that module, and empties
        // the quadro's fields when the module has no row.
        [Fact]
        public void CU_MostraIlModuloScelto()
        {
            var modello = ApriModello();
            try
            {
                var cu = ApriCU(modello);
                Assert.Equal(4001.0, Valore(cu.grdG1, "DB001001"));
                Assert.Equal(9001.0, Valore(cu.grdG3, "DF001801"));
                Assert.Equal("H1", Valore(cu.grdH, "AU001001"));

                // Setting Value raises ValueChanged. G1 then shows module 2's value 4002, G3 has
                // no module-2 row and shows 0, and H keeps its module-1 row.
                cu.udNModuliG.Value = 2;
                Assert.Equal(4002.0, Valore(cu.grdG1, "DB001001"));
                Assert.Equal(0, Righe(cu.grdG3));
                Assert.Equal(1, Righe(cu.grdH));

                // L has no module-2 row, and changing L leaves H untouched.
                cu.udNModuliL.Value = 2;
                Assert.Equal(0, Righe(cu.grdL));
                Assert.Equal(1, Righe(cu.grdH));
            }
            finally { Chiudi(modello); }
        }

        // A quadro's tick turns its fields on and off; Annullamento unticks and locks the
        // three quadri, another choice unlocks them.
        [Fact]
        public void CU_QuadriAccesiESpenti()
        {
            var modello = ApriModello();
            try
            {
                var cu = ApriCU(modello);
                cu.chkQuadroH.Checked = false;
                Assert.False(cu.udNModuliH.Enabled);
                Assert.False(cu.grdH.Enabled);
                Assert.True(cu.grdG1.Enabled);
                cu.chkQuadroH.Checked = true;
                Assert.True(cu.grdH.Enabled);

                // Annullamento unticks all three quadri and disables them along with their grids.
                cu.optTipoInvio_2.Checked = true;
                foreach (var quadro in new[] { cu.chkQuadroG, cu.chkQuadroH, cu.chkQuadroL })
                    Assert.False(quadro.Checked || quadro.Enabled);
                Assert.False(cu.grdG1.Enabled || cu.grdH.Enabled || cu.grdL.Enabled);

                // Sostitutivo enables the tick boxes again.
                cu.optTipoInvio_1.Checked = true;
                Assert.True(cu.chkQuadroG.Enabled && cu.chkQuadroH.Enabled && cu.chkQuadroL.Enabled);
            }
            finally { Chiudi(modello); }
        }

        // The help lists the annotation codes; a filter narrows the list.
        [Fact]
        public void AiutoAnnotazioni_ElencaICodici()
        {
            var modello = ApriModello();
            try
            {
                var cu = ApriCU(modello);
                var righe = -1;
                // The box is the search window; its rows are counted while it is open. Returning
                // null makes Modali close it; the two codes are AA and AB.
                Ambiente.Modali(cu.cmdHelpAnnotazioni.PerformClick, box => { righe = Righe(((frmRicerca)box).grdRicerca); return null; });
                Assert.Equal(2, righe);

                // The getter gives a live instance, making a new one if the last was disposed. The
                // filter leaves only AB.
                My.MyProject.Forms.frmRicerca.CostruisciRicerca("_TCANNOTAZIONI", "CODICE = 'AB'");
                Assert.Equal("Seconda", Valore(My.MyProject.Forms.frmRicerca.grdRicerca, "DESCRIZIONE"));
                Assert.Equal(1, Righe(My.MyProject.Forms.frmRicerca.grdRicerca));
            }
            finally { Chiudi(modello); }
        }
    }
}
