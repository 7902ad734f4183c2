/*
 * Loads six tables of one model (D, G1, G2, G3, H and L) into their grids, filtered by the model
 * ID and company code held in Program. Each table has its own adapter and dataset, created in the
 * constructor. The Load handler passes each pair to Riempi, and all six share one connection.
 * Closing asks for confirmation unless ControllaUscita is false. The buttons print the model or
 * open a detail form for the row selected in D.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CU2019
{
    public partial class frmModello : System.Windows.Forms.Form
    {
        public frmModello()
        {
            // The handlers are attached here, before the fields are set, but Load only fires
            // later, when the form is shown.
            this.Load += new EventHandler(frmModello_Load);
            this.FormClosing += new FormClosingEventHandler(frmModello_FormClosing);

            this.ControllaUscita = true;
            this.InviaFile = false;
            this.ControlloFormaleScrittoLog = false;
            // The adapters and datasets must exist before Load runs, because Riempi uses them
            // without a null check.
            this.daD = new OleDbDataAdapter();
            this.dsD = new DataSet();
            this.daG1 = new OleDbDataAdapter();
            this.dsG1 = new DataSet();
            this.daG2 = new OleDbDataAdapter();
            this.dsG2 = new DataSet();
            this.daG3 = new OleDbDataAdapter();
            this.dsG3 = new DataSet();
            this.daH = new OleDbDataAdapter();
            this.dsH = new DataSet();
            this.daL = new OleDbDataAdapter();
            this.dsL = new DataSet();
            InitializeComponent();
        }
        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // components is only set when the designer adds components, so the check avoids
                // calling Dispose on null.
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // While true, closing the window asks to confirm.
        internal bool ControllaUscita;
        internal bool InviaFile;
        internal bool ControlloFormaleScrittoLog;
        internal OleDbDataAdapter daD;
        internal DataSet dsD;
        internal OleDbDataAdapter daG1;
        internal DataSet dsG1;
        internal OleDbDataAdapter daG2;
        internal DataSet dsG2;
        internal OleDbDataAdapter daG3;
        internal DataSet dsG3;
        internal OleDbDataAdapter daH;
        internal DataSet dsH;
        internal OleDbDataAdapter daL;
        internal DataSet dsL;

        // Each section shows the rows of the model (ID and CodiceAz of the settings).
        private void frmModello_Load(object sender, EventArgs e)
        {
            // OleDbDataAdapter.Fill opens a closed connection and closes it again afterwards, so
            // one unopened connection serves all six fills.
            var db = new OleDbConnection(Program.StringaConnessione);
            Riempi(daD, dsD, "D", "PROGRESSIVO", db, grdD);
            // The sections after D also sort by MODULO, so rows with the same PROGRESSIVO stay
            // together in module order.
            Riempi(daG1, dsG1, "G1", "PROGRESSIVO, MODULO", db, grdG1);
            Riempi(daG2, dsG2, "G2", "PROGRESSIVO, MODULO", db, grdG2);
            Riempi(daG3, dsG3, "G3", "PROGRESSIVO, MODULO", db, grdG3);
            Riempi(daH, dsH, "H", "PROGRESSIVO, MODULO", db, grdH);
            Riempi(daL, dsL, "L", "PROGRESSIVO, MODULO", db, grdL);
            Text = "Modello CU 2019 - " + Program.CodiceAz + " - ID " + Program.IDModello;
        }

        private static void Riempi(OleDbDataAdapter da, DataSet ds, string tabella, string ordine, OleDbConnection db, DataGridView griglia)
        {
            // The table and order names come from fixed strings in Load. The two ? markers are
            // positional OleDb parameters, bound in the order they are added below.
            da.SelectCommand = new OleDbCommand("SELECT * FROM " + tabella + " WHERE ID = ? AND CodiceAz = ? ORDER BY " + ordine, db);
            da.SelectCommand.Parameters.AddWithValue("ID", Program.IDModello);
            da.SelectCommand.Parameters.AddWithValue("CodiceAz", Program.CodiceAz);
            // Clearing first means a repeated fill replaces the rows instead of adding duplicates.
            ds.Clear();
            da.Fill(ds, tabella);
            // The grid shows the table that Fill created under the name in tabella, so both names
            // must match.
            griglia.DataSource = ds.Tables[tabella];
        }

        private void frmModello_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only a No answer cancels the close. When ControllaUscita is false, the window closes
            // without asking.
            if (ControllaUscita && Interaction.MsgBox("Chiudere il modello?", MsgBoxStyle.YesNo | MsgBoxStyle.Question, "Uscita") == MsgBoxResult.No)
                e.Cancel = true;
        }

        // Prints the model shown; the PDF lands on the desktop.
        private void cmdStampa_Click(object sender, EventArgs e)
        {
            var stampa = new DllStampaModello.clsStampaModelloOrdinario();
            stampa.IniziaStampa(Program.CartellaModelli, Program.IDModello.ToString(), Program.StringaConnessione, Program.CodiceAz);
            stampa.StampaDefinitivamente();
        }

        // Opens the CU of the recipient selected in D.
        private void cmdApriCU_Click(object sender, EventArgs e)
        {
            // With no current row in D, there is no PROGRESSIVO to open.
            if (grdD.CurrentRow == null)
                return;
            var cu = new frmCU(Conversions.ToLong(((DataRowView)grdD.CurrentRow.DataBoundItem)["PROGRESSIVO"]));
            // Show(this) opens the CU form without blocking and makes this form its owner.
            cu.Show(this);
        }
    }
}
