/*
 * Main window that starts and stops NC sampling, tying the buttons, the status list and a timer
 * together. Start checks the working folder, creates the sampler, clears the status columns,
 * submits the first batch and enables the timer, which then submits one more sample per tick. Stop
 * and closing both only set RequestStop. The timer finishes the stop once the sampler reports
 * IsStop: it cleans up agent processes, resets the buttons and closes the form if a close was
 * requested.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Rendatix.MtConnect.AdapterControl;
using Rendatix.MtConnect.AgentControl;
using Rendatix.MtConnect.ManageNcSample;
using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.Common;

namespace Rendatix.MtConnect.FormMain
{
    public partial class cFormMain : Form
    {
        cCMN_CmnObjs CmnObjs;
        public cManageNcSample ManageNcSample;
        cAgentControl AgentControl;
        /// <summary>
        /// True from a successful start until the timer confirms the stop; while it is true the
        /// form refuses to close.
        /// </summary>
        bool Running = false;
        bool RequestStop;
        bool RequestClose;
        cCMN_Dialog Dialog;

        public cFormMain(cCMN_CmnObjs CmnObjs)
        {
            this.CmnObjs = CmnObjs;

            InitializeComponent();

            Text = CmnObjs.AppTitle + " (" + CmnObjs.AppVers + ")";

            Dialog = new cCMN_Dialog(CmnObjs);

            RequestStop = false;
            RequestClose = false;

            BtnChangeStop();

            LV_NcStatusReflesh();
            AgentControl = new cAgentControl(CmnObjs, CmnObjs.AppInfo.MtConnectFolder);
            // Agent processes are cleaned here at startup and again by the timer after each stop.
            AgentControl.AllProcessClean();

        }

        private void cFormMain_Paint(object sender, PaintEventArgs e)
        {
            // Sizes the panels from the client area on every paint. Example: a client area of 800
            // by 600 with a 120-wide button panel gives a base of 800 by 592, a list panel of 662
            // by 592 and a list view of 654 by 584.
            Size cSize = this.ClientSize;
            FlwLayoutPnl_Base.Width = cSize.Width;
            FlwLayoutPnl_Base.Height = cSize.Height - 8;

            FlwLayoutPnl_NcList.Width = FlwLayoutPnl_Base.Width - (FlwLayoutPnl_CmdBtn.Width + 18 );
            FlwLayoutPnl_NcList.Height = FlwLayoutPnl_Base.Height;

            LV_NcStatus.Width  = FlwLayoutPnl_NcList.Width  - 8 ;
            LV_NcStatus.Height = FlwLayoutPnl_NcList.Height - 8;

        }

        private void Btn_Info_Click(object sender, EventArgs e)
        {
            Rendatix.MtConnect.FormInfo.cFormInfo cFormInfo = new Rendatix.MtConnect.FormInfo.cFormInfo(CmnObjs);
            cFormInfo.ShowDialog();
        }

        private void Btn_Settings_Click(object sender, EventArgs e)
        {
            Rendatix.MtConnect.FormSettings.cFormSettings cFormSettings = new Rendatix.MtConnect.FormSettings.cFormSettings(CmnObjs);
            cFormSettings.ShowDialog();

            // The list is rebuilt after the settings dialog closes, so added, removed or disabled
            // entries show at once.
            CmnObjs.DataItemInfo.CheckCount();             
            LV_NcStatusReflesh();
        }

        private void Btn_Start_Click(object sender, EventArgs e)
        {
            if (!System.IO.Directory.Exists(CmnObjs.AppInfo.MtConnectFolder))
            {
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.WorkingFolderNotExit, CmnObjs.AppInfo.MtConnectFolder);
                return;
            }

            RequestStop = false;

            // Returning here leaves Running false and the buttons in the idle state.
            if (!InitNcSample())
            {
                return;
            }

            Running = true;

            LV_NcStatusClear();
            StartNcSample();
            Tmr_SampleStartTrig.Enabled = true;

            BtnChangeStart();
        }

        private void Btn_Stop_Click(object sender, EventArgs e)
        {
            BtnChangeStopRequest();
           
            RequestStop = true;
        }

        private void cFormMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (Running)
            {
                BtnChangeStopRequest();

                RequestClose = true;
                RequestStop = true;

                // Closing is cancelled and turned into a stop request. After the stop the timer
                // calls Close again; Running is then false, so the close goes through.
                e.Cancel = true;
            }
        }

        private void Tmr_SampleStartTrig_Tick(object sender, EventArgs e)
        {
            int idx;
            if ( ! RequestStop )
            {
                if (ManageNcSample.Submit(out idx))
                {
                    LV_NcStatusUpdateExec(idx);
                }
            }
            else
            {
                // Until the sampler has stopped, each tick does nothing and waits.
                if ( ManageNcSample.IsStop )
                {
                    this.LV_NcStatus.Refresh();
                    this.Refresh();

                    ManageNcSample.Stop();
                    AgentControl.AllProcessClean();

                    Running = false;

                    Tmr_SampleStartTrig.Enabled = false;

                    BtnChangeStop();

                    if ( RequestClose )
                    {
                        this.Close();
                    }
                }
            }
        }
    }
}
