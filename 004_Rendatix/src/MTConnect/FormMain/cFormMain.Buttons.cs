/*
 * Sets button and list-row state for the main form. BtnChangeStop is the idle state, with only
 * Stop disabled; BtnChangeStart is the running state, with only Stop enabled. BtnChangeStopRequest
 * disables all four buttons while a stop is pending. The list view drops any selection as soon as
 * it is made.
 */
using System.Windows.Forms;

using Rendatix.MtConnect.ManageNcSample;
using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.FormSettings;
using Rendatix.MtConnect.FormEditNcInfo;


namespace Rendatix.MtConnect.FormMain
{
    public partial class cFormMain : Form
    {
        private void LV_NcStatus_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            if (e.IsSelected)
            {
                // Clearing the selection raises this event again with IsSelected false, which does
                // nothing, so the handler does not loop.
                e.Item.Selected = false;
            }
        }

        private void BtnChangeStart()
        {
            Btn_Info.Enabled     = false;
            Btn_Settings.Enabled = false;
            Btn_Start.Enabled    = false;
            Btn_Stop.Enabled     = true;
        }

        private void BtnChangeStop()
        {
            Btn_Info.Enabled     = true;
            Btn_Settings.Enabled = true;
            Btn_Start.Enabled    = true;
            Btn_Stop.Enabled     = false;
        }

        private void BtnChangeStopRequest()
        {
            Btn_Info.Enabled     = false;
            Btn_Settings.Enabled = false;
            Btn_Start.Enabled    = false;
            Btn_Stop.Enabled     = false;
        }
    }
}
