/*
 * Keeps the status ListView in step with the settings and the sampling results. LV_NcStatusReflesh
 * builds one row per enabled NC entry, with six columns: status, Id, last update time, message,
 * agent port and adapter port. LV_NcStatusClear blanks the status, time and message columns before
 * a run. LV_NcStatusUpdateExec marks a row as executing, and LV_NcStatusUpdateResult writes OK or
 * NG with a message and the update time. Row indexes that come in from sampling must match the
 * order in which rows were added here.
 */
using System.Text;
using System.Windows.Forms;

using Rendatix.MtConnect.Common;

namespace Rendatix.MtConnect.FormMain
{
    public partial class cFormMain : Form
    {

        private void LV_NcStatusReflesh()
        {
            LV_NcStatus.BeginUpdate();
            LV_NcStatus.Items.Clear();

            // i runs over the whole settings list, disabled entries included, but only enabled
            // entries get a row. Port offsets therefore follow the settings position, while row
            // indexes count only enabled entries. Example: with agent start 5000, adapter start
            // 7000 and entries A enabled, B disabled, C enabled, the rows are A 5000/7000 at index
            // 0 and C 5002/7002 at index 1.
            for (int i = 0; i < CmnObjs.FILES_Settings.Items.NcInfoArrayList.Count; i++)
            {
                Rendatix.MtConnect.Files.cFILES_Settings.cNcInfo cNcInfo = (Rendatix.MtConnect.Files.cFILES_Settings.cNcInfo)CmnObjs.FILES_Settings.Items.NcInfoArrayList[i];
                int AgentPortNum   = CmnObjs.FILES_Settings.Items.System.AgentStartIpPortNum;
                int AdapterPortNum = CmnObjs.FILES_Settings.Items.System.AdapterStartIpPortNum;

                if (cNcInfo.Enable)
                {
                    System.Windows.Forms.ListViewItem wLvItem;

                    if (CmnObjs.FILES_Settings.Items.System.AgentEnable)
                    {
                        // In TYPE1 mode each NC gets its own agent port, the start port plus its
                        // position; in any other mode every row shows the same start port.
                        if (CmnObjs.FILES_Settings.Items.System.AgentMode == eCMN_AgentMode.TYPE1)
                        {
                            wLvItem = new System.Windows.Forms.ListViewItem(
                                    new string[] {  string.Empty ,
                                                    cNcInfo.Id ,
                                                    string.Empty ,
                                                    string.Empty ,
                                                    (AgentPortNum   + i).ToString() ,
                                                    (AdapterPortNum + i).ToString()
                                                } );
                        }
                        else
                        {
                            wLvItem = new System.Windows.Forms.ListViewItem(
                                    new string[] {  string.Empty ,
                                                    cNcInfo.Id ,
                                                    string.Empty ,
                                                    string.Empty ,
                                                    CmnObjs.FILES_Settings.Items.System.AgentStartIpPortNum.ToString() ,
                                                    (AdapterPortNum + i).ToString()
                                                 } );
                        }
                    }
                    else
                    {
                        // With the agent disabled the agent port column is left blank, while the
                        // adapter port still follows the settings position.
                        wLvItem = new System.Windows.Forms.ListViewItem(        // Agent Off
                                    new string[] {  string.Empty ,
                                                    cNcInfo.Id,
                                                    string.Empty ,
                                                    string.Empty ,
                                                    string.Empty,
                                                    (AdapterPortNum + i).ToString()
                                                } );
                    }

                    LV_NcStatus.Items.Add(wLvItem);
                }
            }

            LV_NcStatus.EndUpdate();
        }

        private void LV_NcStatusClear()
        {
            LV_NcStatus.BeginUpdate();

            try
            {
                // Only columns 0, 2 and 3 are blanked, so the Id and ports stay; the inner catch
                // skips a row with missing subitems and carries on with the rest.
                for (int idx = 0; idx < LV_NcStatus.Items.Count; idx++)
                {
                    try
                    {
                        LV_NcStatus.Items[idx].SubItems[0].Text = string.Empty;
                        LV_NcStatus.Items[idx].SubItems[2].Text = string.Empty;
                        LV_NcStatus.Items[idx].SubItems[3].Text = string.Empty;
                    }
                    catch
                    {
                    }
                }
            }
            catch
            {
            }

            LV_NcStatus.EndUpdate();
        }

        /// <summary>
        /// idx is a row index in the list, as returned by Submit. A bad index is ignored by the
        /// catch, which still ends the update.
        /// </summary>
        private void LV_NcStatusUpdateExec(int idx)
        {

            try
            {
                LV_NcStatus.BeginUpdate();

                LV_NcStatus.Items[idx].SubItems[0].Text = CmnObjs.CharString.GetString( cCMN_CharString.eId.Exec ) ;
                LV_NcStatus.Items[idx].SubItems[2].Text = string.Empty;
                LV_NcStatus.Items[idx].SubItems[3].Text = string.Empty;

                LV_NcStatus.EndUpdate();
                LV_NcStatus.Refresh();
            }
            catch
            {
                LV_NcStatus.EndUpdate();
            }

        }

        private void LV_NcStatusUpdateResult(cCMN_NcSamplingResult NcSamplingResult)
        {
            try
            {
                LV_NcStatus.BeginUpdate();

                // Each listed result sets column 0 to OK or NG and column 3 to its message; any
                // other result falls to default and leaves both columns as they were.
                switch (NcSamplingResult.SummaryResult)
                {
                    case cCMN_NcSamplingResult.eSummaryResult.OK:
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[0].Text = "OK" ;
                        // OK clears any earlier error message.
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[3].Text = string.Empty;
                        break;

                    case cCMN_NcSamplingResult.eSummaryResult.AdapterError :
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[0].Text = "NG";
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[3].Text = CmnObjs.CharString.GetString(cCMN_CharString.eId.AdapterError) + " " + NcSamplingResult.OptStr;
                        break;

                    case cCMN_NcSamplingResult.eSummaryResult.CommError :
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[0].Text = "NG";
                        // The result is written as its integer value, then a colon and the cause's
                        // text. Example: a result of 3 with cause X gives the CommError text
                        // followed by " 3:X".
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[3].Text = CmnObjs.CharString.GetString(cCMN_CharString.eId.CommError) + string.Format(" {0}:{1}", ((int)NcSamplingResult.BCommResult).ToString() , NcSamplingResult.BCommResultCause.ToString());
                        break;

                    case cCMN_NcSamplingResult.eSummaryResult.DataError :
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[0].Text = "NG";
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[3].Text = CmnObjs.CharString.GetString(cCMN_CharString.eId.ReceiveDataError) + " " + NcSamplingResult.OptStr;
                        break;

                    case cCMN_NcSamplingResult.eSummaryResult.FileAccessError :
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[0].Text = "NG";
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[3].Text = CmnObjs.CharString.GetString(cCMN_CharString.eId.FileAccessError) + " " + NcSamplingResult.OptStr;
                        break;

                    case cCMN_NcSamplingResult.eSummaryResult.WorkFolderNotExist :
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[0].Text = "NG";
                        LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[3].Text = CmnObjs.CharString.GetString(cCMN_CharString.eId.WorkingFolderNotExist) + " " + NcSamplingResult.OptStr;
                        break;

                    default:
                        break;
                }

                // The time is written for every result, including one that falls to default.
                LV_NcStatus.Items[NcSamplingResult.NcListViewIdx].SubItems[2].Text = NcSamplingResult.LastUpdateDateTime.ToString();

                LV_NcStatus.EndUpdate();
                // Refresh forces an immediate repaint after EndUpdate, so the new row text shows
                // without waiting for the message loop.
                LV_NcStatus.Refresh();
            }
            catch
            {
                // A bad NcListViewIdx throws into this catch, which still ends the update but
                // skips Refresh.
                LV_NcStatus.EndUpdate();
            }


        }
    }
}
