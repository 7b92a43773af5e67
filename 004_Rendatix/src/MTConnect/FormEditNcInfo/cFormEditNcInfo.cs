/*
 * Modal dialog that edits one NC entry held in a cFormSettings.cNcInfoEditInfo. Edit stores the
 * entry and blocks in ShowDialog. The Shown handler then copies the entry's values into the
 * controls and sets up the Id box by mode. Save runs the checks in this order: Id, Enable, name or
 * address, port, series. Each check writes its value into NcEditInfo.NcInfo as it passes, so a
 * later failure leaves the earlier fields already written. Edit returns Complete after a full
 * save, Quit after Cancel, and None otherwise.
 */
using System;
using System.Windows.Forms;

using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.FormSettings;

namespace Rendatix.MtConnect.FormEditNcInfo
{
    public partial class cFormEditNcInfo : Form
    {
        /// <summary>
        /// Stays None unless one of the two buttons sets it; Edit returns whatever value it holds
        /// when the dialog closes.
        /// </summary>
        eEditResult Result = eEditResult.None;

        cCMN_Dialog Dialog;
        cCMN_CmnObjs CmnObjs;
        cFormSettings.cNcInfoEditInfo NcEditInfo;

        public cFormEditNcInfo(cCMN_CmnObjs CmnObjs)
        {
            InitializeComponent();

            this.CmnObjs = CmnObjs;
            Dialog = new cCMN_Dialog(CmnObjs);

            // Lists the enum names as text so that Cbox_CncSeries_Validating can turn the selected
            // item back into a value with Enum.Parse; setting index 0 below needs the enum to have
            // at least one member.
            Cbox_CncSeries.Items.Clear();
            foreach (eCMN_CncSeries tmp in Enum.GetValues(typeof(eCMN_CncSeries)))
            {
                Cbox_CncSeries.Items.Add(tmp.ToString());
            }
            Cbox_CncSeries.SelectedIndex = 0;
        }

        private void FormSettingsNcInfo_Shown(object sender, EventArgs e)
        {
            // In Add mode the Id can be typed and gets focus; in any other mode it is read-only
            // and skipped by Tab, so focus starts on the Enable box.
            switch (NcEditInfo.Mode)
            {
                case eEditMode.Add:
                    Tbox_Id.ReadOnly = false;
                    Tbox_Id.TabStop  = true;
                    Tbox_Id.Focus();
                    break;
                default:
                    Tbox_Id.ReadOnly = true;
                    Tbox_Id.TabStop  = false;
                    Chkbox_Enable.Focus();
                    break;
            }

            Tbox_Id.Text = NcEditInfo.NcInfo.Id;
            Chkbox_Enable.Checked = NcEditInfo.NcInfo.Enable;
            Tbox_NameOrIpAddress.Text = NcEditInfo.NcInfo.NameOrIpAddress;
            Tbox_IpPortNum.Text = NcEditInfo.NcInfo.IpPortNum.ToString();

            // Selects the combo row that matches the stored series name, replacing the
            // constructor's default of index 0 with the entry's value.
            Cbox_CncSeries.SelectedIndex = CmnObjs.CheckInput.ConvertCboxItemsSelectedIdx( Cbox_CncSeries, NcEditInfo.NcInfo.CncSeries.ToString() );
        }

        /// <summary>
        /// NcEditInfo must be stored before ShowDialog because the Shown handler reads it.
        /// </summary>
        public eEditResult Edit(cFormSettings.cNcInfoEditInfo NcEditInfo)
        {
            this.NcEditInfo = NcEditInfo;

            ShowDialog();

            return Result;
        }

        private void Btn_Cancel_Click(object sender, EventArgs e)
        {
            Result = eEditResult.Quit;
            Close();
        }

        private void Btn_Save_Click(object sender, EventArgs e)
        {
            try
            {
                // Throwing only jumps to the empty catch. The failing check has already focused
                // its control and shown the error, so the dialog stays open and Result is
                // unchanged.
                if (!Tbox_Id_Validating())
                {
                    throw new Exception();
                }

                NcEditInfo.NcInfo.Enable = Chkbox_Enable.Checked;

                if (!Tbox_NameOrIpAddress_Validating())
                {
                    throw new Exception();
                }

                if (!Tbox_IpPortNum_Validating())
                {
                    throw new Exception();
                }

                if (!Cbox_CncSeries_Validating())
                {
                    throw new Exception();
                }

                Result = eEditResult.Complete;
                Close();
            }
            catch
            {
            }
        }

        #region InputValidating
        private bool Tbox_Id_Validating()
        {
            if (!CmnObjs.CheckInput.isHankaku(Tbox_Id.Text))
            {
                Tbox_Id.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_Id.Text);
                return false;
            }

            // The Id must be 1 to 20 characters; this runs after the half-width check and before
            // the file-name check.
            if (!CmnObjs.CheckInput.StringLength(Tbox_Id.Text, 1, 20))
            {
                Tbox_Id.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_Id.Text);
                return false;
            }

            if (!CmnObjs.CheckInput.IsValidFileName(Tbox_Id.Text))
            {
                Tbox_Id.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_Id.Text);
                return false;
            }

            // Looks the typed Id up in the table of existing entries; the Hashtable indexer gives
            // null for a missing key, and that is the only case that accepts the Id.
            cFILES_Settings.cNcInfo wNcInfo = (cFILES_Settings.cNcInfo)(NcEditInfo.HashtableEditNcInfo)[Tbox_Id.Text];

            if ( wNcInfo == null)
            {
                NcEditInfo.NcInfo.Id = Tbox_Id.Text;
            }
            else
            {
                Tbox_Id.Focus();
                string sCause = "(" + Tbox_Id.Text + ")";
                Dialog.ConfirmDialogPreOption(eCMN_ErrorID.ConfirmAlreadyExist, sCause);
                return false;
            }

            return true;
        }

        private bool Tbox_NameOrIpAddress_Validating()
        {
            // Only emptiness is checked here; any non-empty text is stored as it is.
            if (Tbox_NameOrIpAddress.Text.Length == 0)
            {
                Tbox_NameOrIpAddress.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_NameOrIpAddress.Text);
                return false;
            }

            NcEditInfo.NcInfo.NameOrIpAddress = Tbox_NameOrIpAddress.Text;

            return true;
        }

        private bool Tbox_IpPortNum_Validating()
        {
            // Passes the stored port field by ref with a lower bound of 1, so the helper both
            // checks the text and writes the value.
            if (!CmnObjs.CheckInput.IsGreaterEqual( ref NcEditInfo.NcInfo.IpPortNum, Tbox_IpPortNum.Text, 1))
            {
                Tbox_IpPortNum.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_IpPortNum.Text);
                return false;
            }

            return true;
        }

        private bool Cbox_CncSeries_Validating()
        {
            try
            {
                // A null SelectedItem, or a name that Enum.Parse rejects, throws; both land in the
                // catch and are reported as an input error.
                NcEditInfo.NcInfo.CncSeries = (eCMN_CncSeries)Enum.Parse(typeof(eCMN_CncSeries), Cbox_CncSeries.SelectedItem.ToString());
            }
            catch
            {
                Cbox_CncSeries.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_CncSeries.Text);
                return false;
            }
            return true;
        }

        #endregion

    }
}
