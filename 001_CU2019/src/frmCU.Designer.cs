using System;

namespace CU2019;

public partial class frmCU : System.Windows.Forms.Form
{

    private long ProgressivoCU;

    private void udNModuliG_ValueChanged(object sender, EventArgs e)
    {
        SvuotaCampiGHL(true, false, false);
        RiempiDatiHGL(this.ProgressivoCU, false, 0L, true, udNModuliG.Value, false, 0L);
        RiempiCampiGHL();
    }

    private void udNModuliH_ValueChanged(object sender, EventArgs e)
    {
        SvuotaCampiGHL(false, true, false);
        RiempiDatiHGL(ProgressivoCU, true, udNModuliH.Value, false, 0L, false, 0L);
        RiempiCampiGHL();
    }

    private void udNModuliL_ValueChanged(object sender, EventArgs e)
    {
        SvuotaCampiGHL(false, false, true);
        RiempiDatiHGL(ProgressivoCU, false, 0L, false, 0L, true, udNModuliL.Value);
        RiempiCampiGHL();
    }

    private void optTipoInvio_2_CheckedChanged(object sender, EventArgs e)
    {
        if (optTipoInvio_2.Checked)
        {
            chkQuadroG.Checked = false;
            chkQuadroG.Enabled = false;
            chkQuadroG_CheckedChanged(null, null);
            chkQuadroH.Checked = false;
            chkQuadroH.Enabled = false;
            chkQuadroH_CheckedChanged(null, null);
            chkQuadroL.Checked = false;
            chkQuadroL.Enabled = false;
            chkQuadroL_CheckedChanged(null, null);
        }
        else
        {
            chkQuadroG.Enabled = true;
            chkQuadroG_CheckedChanged(null, null);
            chkQuadroH.Enabled = true;
            chkQuadroH_CheckedChanged(null, null);
            chkQuadroL.Enabled = true;
            chkQuadroL_CheckedChanged(null, null);
        }
    }

    private void cmdHelpAnnotazioni_Click(object sender, EventArgs e)
    {
        My.MyProject.Forms.frmRicerca.CostruisciRicerca("_TCANNOTAZIONI", "");
        My.MyProject.Forms.frmRicerca.ShowDialog();
    }
}
