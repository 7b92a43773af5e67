/*
 * Loads the registered NC entries, the system values and the on/off flags of the macro, M relay
 * and D register items into this form's controls and into a private list. The user can add, copy,
 * edit, delete and reorder NC entries. Each NC edit goes to cFormEditNcInfo with its own cNcInfo
 * object and a table of the other entries' Ids, and the list here changes only after that editor
 * returns Complete. Every list change ends in LV_NcInfoReflesh, so row i of the list view always
 * shows element i of NcInfoArrayList. Save validates the three numeric inputs before anything is
 * written into CmnObjs.FILES_Settings and before the settings file is written.
 */
using System;
using System.Collections;
using System.Windows.Forms;

using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.FormEditNcInfo;

namespace Rendatix.MtConnect.FormSettings
{
    /// <summary>
    /// 設定画面クラス
    /// </summary>
    /// <remarks>
    /// NC一覧、システム設定、公開するマクロ・Mリレー・Dレジスタを写しの上で編集し、
    /// 保存時にのみ FILES_Settings へ書き戻してファイルに保存する。
    /// </remarks>
    public partial class cFormSettings : Form
    {
        /// <summary>
        /// NC情報編集画面(cFormEditNcInfo)への受け渡し情報
        /// </summary>
        public class cNcInfoEditInfo
        {
            public eEditMode Mode;
            /// <summary>
            /// 編集対象 (登録済みNCの写し)
            /// </summary>
            public cFILES_Settings.cNcInfo NcInfo;
            /// <summary>
            /// 重複チェック用の登録済みNC (Id → cNcInfo)。編集中のNC自身は含まない
            /// </summary>
            public Hashtable HashtableEditNcInfo;

            public cNcInfoEditInfo(eEditMode Mode, cFILES_Settings.cNcInfo NcInfo, Hashtable HashtableEditNcInfo)
            {
                this.Mode = Mode;
                this.NcInfo = NcInfo;
                this.HashtableEditNcInfo = HashtableEditNcInfo;
            }
        }

        cCMN_CmnObjs CmnObjs;
        cCMN_Dialog Dialog;
        /// <summary>
        /// 編集中のNC一覧。要素は差し替えのみで、登録済みの cNcInfo を直接書き換えない
        /// </summary>
        ArrayList NcInfoArrayList = new ArrayList();

        public cFormSettings(cCMN_CmnObjs CmnObjs)
        {
            this.CmnObjs = CmnObjs;

            InitializeComponent();

            Dialog = new cCMN_Dialog(CmnObjs);

            Btn_Add.Text  = CmnObjs.CharString.GetString(cCMN_CharString.eId.Add);
            Btn_Edit.Text = CmnObjs.CharString.GetString(cCMN_CharString.eId.Edit);

            // The list must be filled before LV_NcInfoReflesh, which draws only NcInfoArrayList;
            // passing 0 selects the first row when there is one.
            CmnObjs.FILES_Settings.CopyToNcInfoArrayList(ref NcInfoArrayList);
            LV_NcInfoReflesh(0);

            // システム設定
            cFILES_Settings.cSystem wSystem = CmnObjs.FILES_Settings.Items.System;
            // Items are the enum names in declaration order, and ConvertCboxItemsSelectedIdx then
            // looks up the stored value's name, so the items must exist before SelectedIndex is
            // set; SaveSettings parses the selected name back with Enum.Parse.
            foreach (eCMN_AgentMode tmp in Enum.GetValues(typeof(eCMN_AgentMode)))
            {
                Cbox_AgentMode.Items.Add(tmp.ToString());
            }
            foreach (eCMN_Unit tmp in Enum.GetValues(typeof(eCMN_Unit)))
            {
                Cbox_Unit.Items.Add(tmp.ToString());
            }
            Chkbox_AgentEnable.Checked = wSystem.AgentEnable;
            Cbox_AgentMode.SelectedIndex = CmnObjs.CheckInput.ConvertCboxItemsSelectedIdx(Cbox_AgentMode, wSystem.AgentMode.ToString());
            Tbox_AgentStartIpPortNum.Text = wSystem.AgentStartIpPortNum.ToString();
            Tbox_AdapterStartIpPortNum.Text = wSystem.AdapterStartIpPortNum.ToString();
            Tbox_NcSamplingMinInterval.Text = wSystem.NcSamplingMinInterval.ToString();
            Cbox_Unit.SelectedIndex = CmnObjs.CheckInput.ConvertCboxItemsSelectedIdx(Cbox_Unit, wSystem.Unit.ToString());

            // 公開データ項目 (マクロ #500～, Mリレー M0000～, Dレジスタ D0000～)
            SetCheckedList(Clbox_Macro, CmnObjs.FILES_Settings.Items.MacroList, "#{0}", 500);
            // Item index equals array index, which GetCheckedList relies on: index 7 here shows
            // "M0007", while index 0 of the macro list shows "#500".
            SetCheckedList(Clbox_MRelay, CmnObjs.FILES_Settings.Items.Plc_MRelayList, "M{0:0000}", 0);
            SetCheckedList(Clbox_DRegister, CmnObjs.FILES_Settings.Items.Plc_DRegisterList, "D{0:0000}", 0);
        }

        /// <summary>
        /// Builds one item per array element, named by Format with the value i + Offset, then
        /// checks the items whose flag is true.
        /// </summary>
        private void SetCheckedList(CheckedListBox Clbox, bool[] List, string Format, int Offset)
        {
            // 項目は一括で登録する (1件ずつの Add は数千件で遅い)
            string[] Names = new string[List.Length];
            for (int i = 0; i < List.Length; i++)
            {
                Names[i] = string.Format(Format, i + Offset);
            }
            Clbox.Items.AddRange(Names);
            // Checking runs after AddRange because SetItemChecked needs an item to exist at that
            // index.
            for (int i = 0; i < List.Length; i++)
            {
                if (List[i])
                {
                    Clbox.SetItemChecked(i, true);
                }
            }
        }

        /// <summary>
        /// Writes the check states back into the given array in place, reading one item per
        /// element, so the box must hold at least List.Length items; SetCheckedList built it from
        /// the same array.
        /// </summary>
        private void GetCheckedList(CheckedListBox Clbox, bool[] List)
        {
            for (int i = 0; i < List.Length; i++)
            {
                List[i] = Clbox.GetItemChecked(i);
            }
        }

        /// <summary>
        /// Rebuilds every row instead of patching single rows, so rows and list indices cannot
        /// drift apart. An out-of-range SelIdx, such as -1 after the only entry is deleted, leaves
        /// no row selected.
        /// </summary>
        private void LV_NcInfoReflesh(int SelIdx)
        {
            LV_NcInfo.BeginUpdate();
            LV_NcInfo.Items.Clear();
            foreach (cFILES_Settings.cNcInfo wNcInfo in NcInfoArrayList)
            {
                ListViewItem wLvItem = new ListViewItem(new string[] {
                    wNcInfo.Id,
                    wNcInfo.Enable ? "ON" : "OFF",
                    wNcInfo.NameOrIpAddress,
                    wNcInfo.IpPortNum.ToString(),
                    wNcInfo.CncSeries.ToString() });
                LV_NcInfo.Items.Add(wLvItem);
            }
            if ((0 <= SelIdx) && (SelIdx < LV_NcInfo.Items.Count))
            {
                LV_NcInfo.Items[SelIdx].Selected = true;
                LV_NcInfo.Items[SelIdx].EnsureVisible();
            }
            LV_NcInfo.EndUpdate();
        }

        private int LV_NcInfoSelectedIdx()
        {
            // Only the first selected row is used; -1 means nothing is selected, and every NcInfo
            // method treats -1 as "nothing to do".
            return (LV_NcInfo.SelectedIndices.Count > 0) ? LV_NcInfo.SelectedIndices[0] : -1;
        }

        #region NcInfoList
        /// <summary>
        /// Add / AddCopy / Edit。編集画面には写しを渡し、Complete の時だけ一覧へ反映する
        /// </summary>
        private eEditResult NcInfoEdit(eEditMode Mode, int Idx)
        {
            // Add ignores Idx, so it works with nothing selected; AddCopy and Edit need a valid
            // row and otherwise return None without opening the editor.
            if ((Mode != eEditMode.Add) && ((Idx < 0) || (NcInfoArrayList.Count <= Idx)))
            {
                return eEditResult.None;
            }

            // Keyed by Id, so if two entries ever shared an Id the table would keep only the later
            // one.
            Hashtable wHashtable = new Hashtable();
            for (int i = 0; i < NcInfoArrayList.Count; i++)
            {
                // 編集中のNC自身は重複としない
                if ((Mode == eEditMode.Edit) && (i == Idx))
                {
                    continue;
                }
                cFILES_Settings.cNcInfo wNcInfo = (cFILES_Settings.cNcInfo)NcInfoArrayList[i];
                wHashtable[wNcInfo.Id] = wNcInfo;
            }

            cFILES_Settings.cNcInfo EditNcInfo;
            if (Mode == eEditMode.Add)
            {
                EditNcInfo = new cFILES_Settings.cNcInfo();
            }
            else
            {
                // Built with the cNcInfo(cNcInfo) constructor from the selected entry; the list
                // element itself is never assigned into, only replaced below.
                EditNcInfo = new cFILES_Settings.cNcInfo((cFILES_Settings.cNcInfo)NcInfoArrayList[Idx]);
            }

            // 編集画面は Add の時だけ Id を入力できるので、コピー追加は Id を空にして Add で渡す
            eEditMode EditMode = Mode;
            if (Mode == eEditMode.AddCopy)
            {
                EditNcInfo.Id = string.Empty;
                EditMode = eEditMode.Add;
            }

            cFormEditNcInfo FormEditNcInfo = new cFormEditNcInfo(CmnObjs);
            // Only a Complete result changes the list; any other result leaves NcInfoArrayList and
            // the view untouched.
            eEditResult Result = FormEditNcInfo.Edit(new cNcInfoEditInfo(EditMode, EditNcInfo, wHashtable));

            if (Result == eEditResult.Complete)
            {
                if (Mode == eEditMode.Edit)
                {
                    // Edit replaces the entry at its own position; Add and AddCopy append at the
                    // end, and the index returned by ArrayList.Add is selected: with 3 entries,
                    // the new one is index 3.
                    NcInfoArrayList[Idx] = EditNcInfo;
                }
                else
                {
                    Idx = NcInfoArrayList.Add(EditNcInfo);
                }
                LV_NcInfoReflesh(Idx);
            }
            return Result;
        }

        private void NcInfoDelete(int Idx)
        {
            if ((Idx < 0) || (NcInfoArrayList.Count <= Idx))
            {
                return;
            }

            cFILES_Settings.cNcInfo wNcInfo = (cFILES_Settings.cNcInfo)NcInfoArrayList[Idx];
            // The entry is removed only after OK; the message carries the Id in parentheses.
            if (Dialog.ConfirmDialogPreOption(eCMN_ErrorID.ConfirmDelete, "(" + wNcInfo.Id + ")") != eCMN_ErrorResponse.OK)
            {
                return;
            }

            NcInfoArrayList.RemoveAt(Idx);
            // Selects the row that took the deleted one's place, or the new last row: deleting
            // index 2 of 3 selects 1, and deleting the only entry passes -1, so nothing is
            // selected.
            LV_NcInfoReflesh(Math.Min(Idx, NcInfoArrayList.Count - 1));
        }

        /// <summary>
        /// Offset -1 で上へ、+1 で下へ
        /// </summary>
        private void NcInfoMove(int Idx, int Offset)
        {
            // Both ends are checked, so moving row 0 up gives DstIdx -1 and does nothing, as does
            // moving the last row down. With an Offset of ±1, the remove and insert swap two
            // neighbours.
            int DstIdx = Idx + Offset;
            if ((Idx < 0) || (NcInfoArrayList.Count <= Idx) || (DstIdx < 0) || (NcInfoArrayList.Count <= DstIdx))
            {
                return;
            }

            object wNcInfo = NcInfoArrayList[Idx];
            NcInfoArrayList.RemoveAt(Idx);
            NcInfoArrayList.Insert(DstIdx, wNcInfo);
            LV_NcInfoReflesh(DstIdx);
        }
        #endregion

        /// <summary>
        /// 入力をチェックし、すべて正しい時だけ FILES_Settings へ書き戻して保存する
        /// </summary>
        private bool SaveSettings()
        {
            // Values go into a new cSystem, and Items.System is replaced only after all three
            // checks pass, so a failed check leaves the stored system values as they were.
            cFILES_Settings.cSystem wSystem = new cFILES_Settings.cSystem(CmnObjs.FILES_Settings.Items.System);

            wSystem.AgentEnable = Chkbox_AgentEnable.Checked;
            wSystem.AgentMode = (eCMN_AgentMode)Enum.Parse(typeof(eCMN_AgentMode), Cbox_AgentMode.SelectedItem.ToString());
            wSystem.Unit = (eCMN_Unit)Enum.Parse(typeof(eCMN_Unit), Cbox_Unit.SelectedItem.ToString());

            // The checks run in on-screen order with a minimum of 1 and stop at the first failure,
            // which focuses that box and names its label in the error.
            if (!CmnObjs.CheckInput.IsGreaterEqual(ref wSystem.AgentStartIpPortNum, Tbox_AgentStartIpPortNum.Text, 1))
            {
                Tbox_AgentStartIpPortNum.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_AgentStartIpPortNum.Text);
                return false;
            }

            if (!CmnObjs.CheckInput.IsGreaterEqual(ref wSystem.AdapterStartIpPortNum, Tbox_AdapterStartIpPortNum.Text, 1))
            {
                Tbox_AdapterStartIpPortNum.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_AdapterStartIpPortNum.Text);
                return false;
            }

            if (!CmnObjs.CheckInput.IsGreaterEqual(ref wSystem.NcSamplingMinInterval, Tbox_NcSamplingMinInterval.Text, 1))
            {
                Tbox_NcSamplingMinInterval.Focus();
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.InputDataError, Lbl_NcSamplingMinInterval.Text);
                return false;
            }

            // The in-memory settings change only from here on. If Save then fails, FILES_Settings
            // already holds the new values while the form stays open.
            CmnObjs.FILES_Settings.CopyFromNcInfoArrayList(ref NcInfoArrayList);
            CmnObjs.FILES_Settings.Items.System = wSystem;
            // The flags are written into the arrays that FILES_Settings already holds, so their
            // lengths stay as they were.
            GetCheckedList(Clbox_Macro, CmnObjs.FILES_Settings.Items.MacroList);
            GetCheckedList(Clbox_MRelay, CmnObjs.FILES_Settings.Items.Plc_MRelayList);
            GetCheckedList(Clbox_DRegister, CmnObjs.FILES_Settings.Items.Plc_DRegisterList);

            if (!CmnObjs.FILES_Settings.Save(CmnObjs.AppInfo.FILES_Settings_FN))
            {
                Dialog.ConfirmDialogPostOption(eCMN_ErrorID.FileAccessError, CmnObjs.AppInfo.FILES_Settings_FN);
                return false;
            }
            return true;
        }

        #region Button
        private void Btn_Add_Click(object sender, EventArgs e)
        {
            NcInfoEdit(eEditMode.Add, LV_NcInfoSelectedIdx());
        }

        private void Btn_AddCopy_Click(object sender, EventArgs e)
        {
            NcInfoEdit(eEditMode.AddCopy, LV_NcInfoSelectedIdx());
        }

        private void Btn_Edit_Click(object sender, EventArgs e)
        {
            NcInfoEdit(eEditMode.Edit, LV_NcInfoSelectedIdx());
        }

        private void Btn_Delete_Click(object sender, EventArgs e)
        {
            NcInfoDelete(LV_NcInfoSelectedIdx());
        }

        private void Btn_Up_Click(object sender, EventArgs e)
        {
            NcInfoMove(LV_NcInfoSelectedIdx(), -1);
        }

        private void Btn_Down_Click(object sender, EventArgs e)
        {
            NcInfoMove(LV_NcInfoSelectedIdx(), 1);
        }

        private void Btn_Save_Click(object sender, EventArgs e)
        {
            if (SaveSettings())
            {
                // The form closes only on success, so after an input or file error the user can
                // correct the input and save again.
                Close();
            }
        }

        /// <summary>
        /// 写しを捨てるだけなので、FILES_Settings は開いた時のまま
        /// </summary>
        private void Btn_Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }
        #endregion
    }
}
