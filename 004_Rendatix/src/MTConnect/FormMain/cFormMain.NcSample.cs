/*
 * Starts sampling through a new cManageNcSample and carries its result callbacks back onto the UI
 * thread to update the status list.
 */
using System;
using System.Windows.Forms;

using Rendatix.MtConnect.AdapterControl;
using Rendatix.MtConnect.ManageNcSample;
using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.FormSettings;
using Rendatix.MtConnect.FormEditNcInfo;
using Rendatix.MtConnect.Common;


namespace Rendatix.MtConnect.FormMain
{
    public partial class cFormMain : Form
    {
        private bool InitNcSample()
        {
            ManageNcSample = new cManageNcSample(CmnObjs, TaskNotify);

            // InitNcSample returns true only when Initialze returns non-zero, and Btn_Start_Click
            // goes on only in that case.
            int wRet = ManageNcSample.Initialze();

            if (wRet != 0)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        private void StartNcSample()
        {
            int idx;
            // Keeps submitting until Submit returns false, marking each returned row as executing.
            while (ManageNcSample.Submit(out idx))
            {
                LV_NcStatusUpdateExec(idx);
            }
        }

        #region  TaskNotify
        public void TaskNotify(Object arg)
        {
            try
            {
                // Invoke runs the update on the form's thread and waits for it to finish; any
                // exception, for example once the form's handle is gone, is swallowed.
                this.Invoke(new dTaskNotifyRequest(TaskNotifyRequest), new Object[] { arg });
            }
            catch
            {

            }
        }

        delegate void dTaskNotifyRequest(Object arg);

        private void TaskNotifyRequest(object arg)
        {
            cCMN_NcSamplingResult NcSamplingResult = (cCMN_NcSamplingResult)arg;

            LV_NcStatusUpdateResult(NcSamplingResult);
            // Runs only after the row has been updated.
            ManageNcSample.NotifyAssert();
        }
        #endregion
    }
}
