using System.Windows.Forms;

namespace CU2019
{
    public partial class frmModello
    {
        private System.ComponentModel.IContainer components = null;
        internal TabControl tabSezioni;
        internal DataGridView grdD;
        internal DataGridView grdG1;
        internal DataGridView grdG2;
        internal DataGridView grdG3;
        internal DataGridView grdH;
        internal DataGridView grdL;
        internal Button cmdStampa;
        internal Button cmdApriCU;

        // A grid per section of the model, a button that prints it and one that opens the CU of
        // the recipient selected in D.
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tabSezioni = new TabControl();
            this.grdD = Griglia();
            this.grdG1 = Griglia();
            this.grdG2 = Griglia();
            this.grdG3 = Griglia();
            this.grdH = Griglia();
            this.grdL = Griglia();
            this.cmdStampa = new Button();
            this.cmdApriCU = new Button();

            this.tabSezioni.Dock = DockStyle.Fill;
            this.tabSezioni.TabPages.Add(Pagina("Destinatari (D)", this.grdD));
            this.tabSezioni.TabPages.Add(Pagina("G1", this.grdG1));
            this.tabSezioni.TabPages.Add(Pagina("G2", this.grdG2));
            this.tabSezioni.TabPages.Add(Pagina("G3", this.grdG3));
            this.tabSezioni.TabPages.Add(Pagina("H", this.grdH));
            this.tabSezioni.TabPages.Add(Pagina("L", this.grdL));

            var pulsanti = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 40 };
            this.cmdStampa.Text = "Stampa modello";
            this.cmdStampa.AutoSize = true;
            this.cmdStampa.Click += new System.EventHandler(this.cmdStampa_Click);
            this.cmdApriCU.Text = "Apri CU del destinatario";
            this.cmdApriCU.AutoSize = true;
            this.cmdApriCU.Click += new System.EventHandler(this.cmdApriCU_Click);
            pulsanti.Controls.Add(this.cmdStampa);
            pulsanti.Controls.Add(this.cmdApriCU);

            this.Controls.Add(this.tabSezioni);
            this.Controls.Add(pulsanti);
            this.ClientSize = new System.Drawing.Size(900, 600);
            this.Text = "Modello CU 2019";
        }

        private static DataGridView Griglia()
        {
            return new DataGridView
            {
                Dock = DockStyle.Fill,
                ReadOnly = true,
                AllowUserToAddRows = false,
                MultiSelect = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            };
        }

        private static TabPage Pagina(string titolo, Control griglia)
        {
            var pagina = new TabPage(titolo);
            pagina.Controls.Add(griglia);
            return pagina;
        }
    }
}
