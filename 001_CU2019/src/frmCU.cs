/*
 * Shows the data of one recipient, chosen by its progressivo, in five grids: quadro G's three
 * tables, H and L. On Load, SvuotaCampiGHL unbinds and clears the grids, and RiempiDatiHGL then
 * loads module 1 of each quadro through CaricaModulo. CaricaModulo fills a table of dsCU named
 * after the database table, and RiempiCampiGHL binds each grid to the table of the same name. Each
 * grid's Name equals its table's name, which is how emptying finds the table to clear. Each
 * quadro's tick box turns its module selector and its grids on and off.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace CU2019
{
    // The CU of one recipient of the model: the type of sending and the quadri G (tables G1, G2,
    // G3), H and L, one module at a time.
    public partial class frmCU
    {
        private System.ComponentModel.IContainer components = null;
        internal GroupBox fraTipoInvio;
        internal RadioButton optTipoInvio_0;
        internal RadioButton optTipoInvio_1;
        internal RadioButton optTipoInvio_2;
        internal Button cmdHelpAnnotazioni;
        internal CheckBox chkQuadroG;
        internal CheckBox chkQuadroH;
        internal CheckBox chkQuadroL;
        internal NumericUpDown udNModuliG;
        internal NumericUpDown udNModuliH;
        internal NumericUpDown udNModuliL;
        internal DataGridView grdG1;
        internal DataGridView grdG2;
        internal DataGridView grdG3;
        internal DataGridView grdH;
        internal DataGridView grdL;
        // The rows loaded of the modules shown, a table per grid.
        internal DataSet dsCU = new DataSet();

        public frmCU(long progressivo)
        {
            // Set before InitializeComponent, because the window title built there reads it.
            ProgressivoCU = progressivo;
            InitializeComponent();
            this.Load += new EventHandler(frmCU_Load);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.fraTipoInvio = new GroupBox { Text = "Tipo invio", Location = new Point(10, 5), Size = new Size(420, 45) };
            this.optTipoInvio_0 = new RadioButton { Text = "Ordinario", Location = new Point(10, 18), AutoSize = true, Checked = true };
            this.optTipoInvio_1 = new RadioButton { Text = "Sostitutivo", Location = new Point(140, 18), AutoSize = true };
            this.optTipoInvio_2 = new RadioButton { Text = "Annullamento", Location = new Point(270, 18), AutoSize = true };
            this.fraTipoInvio.Controls.AddRange(new Control[] { this.optTipoInvio_0, this.optTipoInvio_1, this.optTipoInvio_2 });
            this.cmdHelpAnnotazioni = new Button { Text = "Annotazioni...", Location = new Point(450, 18), AutoSize = true };

            this.chkQuadroG = Quadro("Quadro G", 60);
            this.udNModuliG = Moduli(60);
            this.grdG1 = Griglia("G1", 90, 110);
            this.grdG2 = Griglia("G2", 205, 110);
            this.grdG3 = Griglia("G3", 320, 110);
            this.chkQuadroH = Quadro("Quadro H", 440);
            this.udNModuliH = Moduli(440);
            this.grdH = Griglia("H", 470, 90);
            this.chkQuadroL = Quadro("Quadro L", 570);
            this.udNModuliL = Moduli(570);
            this.grdL = Griglia("L", 600, 90);

            this.Controls.AddRange(new Control[] { this.fraTipoInvio, this.cmdHelpAnnotazioni,
                this.chkQuadroG, this.udNModuliG, this.grdG1, this.grdG2, this.grdG3,
                this.chkQuadroH, this.udNModuliH, this.grdH, this.chkQuadroL, this.udNModuliL, this.grdL });
            this.ClientSize = new Size(900, 700);
            this.Text = "CU del destinatario " + ProgressivoCU;

            this.udNModuliG.ValueChanged += new EventHandler(this.udNModuliG_ValueChanged);
            this.udNModuliH.ValueChanged += new EventHandler(this.udNModuliH_ValueChanged);
            this.udNModuliL.ValueChanged += new EventHandler(this.udNModuliL_ValueChanged);
            this.optTipoInvio_2.CheckedChanged += new EventHandler(this.optTipoInvio_2_CheckedChanged);
            this.chkQuadroG.CheckedChanged += new EventHandler(this.chkQuadroG_CheckedChanged);
            this.chkQuadroH.CheckedChanged += new EventHandler(this.chkQuadroH_CheckedChanged);
            this.chkQuadroL.CheckedChanged += new EventHandler(this.chkQuadroL_CheckedChanged);
            this.cmdHelpAnnotazioni.Click += new EventHandler(this.cmdHelpAnnotazioni_Click);
        }

        private static CheckBox Quadro(string testo, int y)
        {
            return new CheckBox { Text = testo, Location = new Point(10, y), AutoSize = true, Checked = true };
        }

        // The module shown, from 1.
        private static NumericUpDown Moduli(int y)
        {
            // Starts at 1 to match the module that Load shows.
            return new NumericUpDown { Location = new Point(180, y), Width = 60, Minimum = 1, Maximum = 99, Value = 1 };
        }

        // Named as the table that it shows.
        private static DataGridView Griglia(string tabella, int y, int altezza)
        {
            // SvuotaCampiGHL uses this Name to find the grid's table in dsCU, so it must stay
            // equal to the database table name.
            return new DataGridView { Name = tabella, Location = new Point(10, y), Size = new Size(880, altezza), AllowUserToAddRows = false };
        }

        // Shows module 1 of each quadro.
        private void frmCU_Load(object sender, EventArgs e)
        {
            // On the first Load no table exists yet in dsCU, so the ?.Clear calls do nothing.
            SvuotaCampiGHL(true, true, true);
            // The arguments go H, G, L, each a flag followed by its module number. This differs
            // from the G, H, L order of SvuotaCampiGHL.
            RiempiDatiHGL(ProgressivoCU, true, 1, true, 1, true, 1);
            RiempiCampiGHL();
        }

        private void chkQuadroG_CheckedChanged(object sender, EventArgs e)
        {
            // One chained assignment, so the selector and all three G grids always share the tick
            // box's state.
            udNModuliG.Enabled = grdG1.Enabled = grdG2.Enabled = grdG3.Enabled = chkQuadroG.Checked;
        }

        private void chkQuadroH_CheckedChanged(object sender, EventArgs e)
        {
            udNModuliH.Enabled = grdH.Enabled = chkQuadroH.Checked;
        }

        private void chkQuadroL_CheckedChanged(object sender, EventArgs e)
        {
            udNModuliL.Enabled = grdL.Enabled = chkQuadroL.Checked;
        }

        // Empties the fields of the quadri named.
        private void SvuotaCampiGHL(bool g, bool h, bool l)
        {
            // Each quadro that is not named puts a null in place of its grids, and those nulls are
            // skipped below. G stands for three grids.
            foreach (var griglia in new[] { g ? grdG1 : null, g ? grdG2 : null, g ? grdG3 : null, h ? grdH : null, l ? grdL : null })
            {
                if (griglia == null)
                    continue;
                // The grid is unbound before its table is cleared.
                griglia.DataSource = null;
                dsCU.Tables[griglia.Name]?.Clear();
            }
        }

        // Loads, for each quadro named, that module's rows of the recipient: G from G1, G2 and G3,
        // H from H, L from L.
        private void RiempiDatiHGL(long progressivo, bool h, decimal moduloH, bool g, decimal moduloG, bool l, decimal moduloL)
        {
            // G's three tables are always loaded with the same module number.
            if (g)
            {
                CaricaModulo("G1", progressivo, moduloG);
                CaricaModulo("G2", progressivo, moduloG);
                CaricaModulo("G3", progressivo, moduloG);
            }
            if (h)
                CaricaModulo("H", progressivo, moduloH);
            if (l)
                CaricaModulo("L", progressivo, moduloL);
        }

        private void CaricaModulo(string tabella, long progressivo, decimal modulo)
        {
            // The table name is placed in the SQL text rather than passed as a parameter;
            // RiempiDatiHGL passes only G1, G2, G3, H or L. The connection is never opened here,
            // because Fill opens and closes it itself.
            var da = new OleDbDataAdapter
            {
                SelectCommand = new OleDbCommand("SELECT * FROM " + tabella + " WHERE ID = ? AND CodiceAz = ? AND PROGRESSIVO = ? AND MODULO = ?", new OleDbConnection(Program.StringaConnessione))
            };
            // OLE DB binds the "?" markers by position, so these four calls must keep the order of
            // the WHERE clause.
            da.SelectCommand.Parameters.AddWithValue("ID", Program.IDModello);
            da.SelectCommand.Parameters.AddWithValue("CodiceAz", Program.CodiceAz);
            da.SelectCommand.Parameters.AddWithValue("PROGRESSIVO", progressivo);
            // The NumericUpDown gives a decimal; 2.0 becomes 2.
            da.SelectCommand.Parameters.AddWithValue("MODULO", (long)modulo);
            // Fill adds rows to a table that already exists. Without this Clear, switching from
            // module 1 to module 2 would show the rows of both modules.
            dsCU.Tables[tabella]?.Clear();
            // The first call creates a table in dsCU named tabella.
            da.Fill(dsCU, tabella);
        }

        // Puts what was loaded into the fields.
        private void RiempiCampiGHL()
        {
            // A table that was never loaded gives null here, and its grid shows nothing.
            grdG1.DataSource = dsCU.Tables["G1"];
            grdG2.DataSource = dsCU.Tables["G2"];
            grdG3.DataSource = dsCU.Tables["G3"];
            grdH.DataSource = dsCU.Tables["H"];
            grdL.DataSource = dsCU.Tables["L"];
        }
    }
}
