/*
 * A window with one read-only grid that shows a query built from a table name and an optional
 * condition. MyProject.Forms keeps one instance of it and makes a new one once that instance is
 * disposed.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;

namespace CU2019
{
    // Lists the rows of a table, such as the annotation codes.
    public partial class frmRicerca : Form
    {
        internal DataGridView grdRicerca;

        public frmRicerca()
        {
            grdRicerca = new DataGridView
            {
                Dock = DockStyle.Fill,
                ReadOnly = true,
                AllowUserToAddRows = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells,
            };
            Controls.Add(grdRicerca);
            Text = "Ricerca";
            Width = 700;
            Height = 450;
            StartPosition = FormStartPosition.CenterParent;
        }

        // Loads the rows of Tabella; a Filtro that is not empty is their WHERE condition.
        public void CostruisciRicerca(string Tabella, string Filtro)
        {
            // Both arguments go into the text as they are. ("_TCANNOTAZIONI", "CODICE = 'AB'")
            // gives SELECT * FROM _TCANNOTAZIONI WHERE CODICE = 'AB'.
            string sql = "SELECT * FROM " + Tabella;
            if (!string.IsNullOrEmpty(Filtro))
                sql += " WHERE " + Filtro;
            var righe = new DataTable(Tabella);
            var da = new OleDbDataAdapter { SelectCommand = new OleDbCommand(sql, new OleDbConnection(Program.StringaConnessione)) };
            // A new DataTable on each call, so the grid shows only the latest query's rows.
            da.Fill(righe);
            grdRicerca.DataSource = righe;
            Text = "Ricerca - " + Tabella;
        }
    }
}
