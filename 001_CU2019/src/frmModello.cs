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
            this.Load += new EventHandler(frmModello_Load);
            this.FormClosing += new FormClosingEventHandler(frmModello_FormClosing);

            // Flags are set before InitializeComponent so any handler raised while the designer
            // builds controls already sees ControllaUscita true and the send and log flags false.
            this.ControllaUscita = true;
            this.InviaFile = false;
            this.ControlloFormaleScrittoLog = false;
            // Each section has its own adapter and DataSet, created here so later loads never find
            // them null.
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
            // The finally block makes base.Dispose run even if disposing the component list
            // throws.
            try
            {
                // Components are released only on an explicit dispose; when components is null
                // there is nothing to release.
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
    }
}
