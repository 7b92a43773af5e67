/*
 * Drives the settings window by clicking its buttons and checks the settings file it saves. Driven
 * runs the clicks under a WinForms timer, which ticks only while a message loop runs, here the
 * loop of each modal window a click opens. Each tick closes a message dialog with its first
 * button, noting its caption, or fills an NC editor from Inputs and presses Save or Cancel.
 * NewCmnObjs points each test at a fresh temporary folder that Dispose deletes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.FormDialog;
using Rendatix.MtConnect.FormEditNcInfo;
using Rendatix.MtConnect.FormSettings;
using Xunit;

namespace Rendatix.Tests
{
    public class FormSettingsTests : IDisposable
    {
        readonly string Dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        // Inputs for each NC editor that opens, in turn: Id, address, port (null keeps the field),
        // then Save; a null entry presses Cancel. Message dialogs get their first button.
        readonly Queue<string[]> Inputs = new Queue<string[]>();
        /// <summary>
        /// Caption of each message dialog the timer closed, in order.
        /// </summary>
        readonly List<string> Messages = new List<string>();

        void Driven(Action run)
        {
            // Tick runs on the UI thread, so the handler can touch the forms directly.
            Timer tmr = new Timer { Interval = 200 };
            tmr.Tick += (s, e) =>
            {
                Form[] forms = Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToArray();
                cFormDialog dlg = forms.OfType<cFormDialog>().FirstOrDefault();
                cFormEditNcInfo ed = forms.OfType<cFormEditNcInfo>().FirstOrDefault();
                // A dialog comes first: one opened by an editor's Save must close before that
                // editor takes more input.
                if (dlg != null)
                {
                    Messages.Add(dlg.Text);
                    dlg.Result = 0;
                    dlg.Close();
                }
                else if (ed != null)
                {
                    // An empty queue cancels the editor, as a null entry does.
                    string[] v = Inputs.Count > 0 ? Inputs.Dequeue() : null;
                    string[] names = { "Tbox_Id", "Tbox_NameOrIpAddress", "Tbox_IpPortNum" };
                    for (int i = 0; v != null && i < names.Length; i++)
                    {
                        if (v[i] != null) ed.Controls.Find(names[i], true)[0].Text = v[i];
                    }
                    // Clicked after this tick returns: the click may open a message dialog.
                    Button btn = (Button)ed.Controls.Find(v == null ? "Btn_Cancel" : "Btn_Save", true)[0];
                    ed.BeginInvoke((Action)btn.PerformClick);
                }
            };
            tmr.Start();
            // Disposing the timer even when run throws keeps it from ticking into later code.
            try { run(); }
            finally { tmr.Dispose(); }
        }

        // The form is shown, as a button only clicks on a visible form.
        static void Click(cFormSettings form, string button, int row = -1)
        {
            form.Show();
            // Selects the row for the buttons that act on an NC entry.
            if (row >= 0) ((ListView)form.Controls.Find("LV_NcInfo", true)[0]).Items[row].Selected = true;
            ((Button)form.Controls.Find(button, true)[0]).PerformClick();
        }

        public void Dispose() => Directory.Delete(Dir, true);

        cCMN_CmnObjs NewCmnObjs()
        {
            cCMN_CmnObjs CmnObjs = new cCMN_CmnObjs();
            Directory.CreateDirectory(Dir);
            CmnObjs.AppInfo.SetMtConnectFolder(Dir);
            // The test host runs from elsewhere: the dialog symbols are in this output folder.
            CmnObjs.AppInfo.PictSymFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "Symbol");
            return CmnObjs;
        }

        /// <summary>
        /// NC Ids in their saved order.
        /// </summary>
        static string[] Ids(cFILES_Settings s) =>
            s.Items.NcInfoArrayList.Cast<cFILES_Settings.cNcInfo>().Select(n => n.Id).ToArray();

        [Fact]
        public void AddEditMoveDeleteAndSave()
        {
            cCMN_CmnObjs CmnObjs = NewCmnObjs();
            cFormSettings form = new cFormSettings(CmnObjs);
            // Queued in the order the editors open: three adds, then the edit of row 0, which
            // keeps NC1 and changes address and port.
            Inputs.Enqueue(new[] { "NC1", "127.0.0.1", "10001" });
            Inputs.Enqueue(new[] { "NC2", "127.0.0.1", "10002" });
            Inputs.Enqueue(new[] { "NC3", "127.0.0.1", "10003" });
            Inputs.Enqueue(new[] { null, "localhost", "10005" });
            form.Controls.Find("Tbox_AdapterStartIpPortNum", true)[0].Text = "7000";
            ((CheckedListBox)form.Controls.Find("Clbox_Macro", true)[0]).SetItemChecked(3, true);

            Driven(() =>
            {
                for (int i = 0; i < 3; i++) Click(form, "Btn_Add");
                // Edit keeps the Id: the entry is not a duplicate of itself.
                Click(form, "Btn_Edit", 0);
                // The adds give NC1, NC2, NC3; Up on row 2 gives NC1, NC3, NC2, and Delete on row
                // 2 leaves NC1, NC3 to save.
                Click(form, "Btn_Up", 2);
                Click(form, "Btn_Delete", 2);
                Click(form, "Btn_Save");
            });

            // Save closed the form, and only one message dialog came up in the whole run.
            Assert.True(form.IsDisposed);
            Assert.Single(Messages);
            cFILES_Settings file = new cFILES_Settings();
            Assert.True(file.Load(CmnObjs.AppInfo.FILES_Settings_FN));
            Assert.Equal(new[] { "NC1", "NC3" }, Ids(file));
            cFILES_Settings.cNcInfo nc1 = (cFILES_Settings.cNcInfo)file.Items.NcInfoArrayList[0];
            Assert.Equal("localhost", nc1.NameOrIpAddress);
            Assert.Equal(10005, nc1.IpPortNum);
            Assert.Equal(7000, file.Items.System.AdapterStartIpPortNum);
            Assert.True(file.Items.MacroList[3]);
        }

        [Fact]
        public void AddRefusesAnExistingId()
        {
            cCMN_CmnObjs CmnObjs = NewCmnObjs();
            CmnObjs.FILES_Settings.Items.NcInfoArrayList.Add(new cFILES_Settings.cNcInfo { Id = "NC1", NameOrIpAddress = "a" });
            cFormSettings form = new cFormSettings(CmnObjs);
            // Save with NC1 is refused with a message; the editor stays open and the null entry
            // then cancels it.
            Inputs.Enqueue(new[] { "NC1", "b", "10001" });
            Inputs.Enqueue(null);

            Driven(() => Click(form, "Btn_Add"));

            Assert.Contains("[1008]", Assert.Single(Messages));
            // No timer runs here to answer a dialog, so this Save is expected to show none.
            Click(form, "Btn_Save");
            cFILES_Settings file = new cFILES_Settings();
            Assert.True(file.Load(CmnObjs.AppInfo.FILES_Settings_FN));
            Assert.Equal(new[] { "NC1" }, Ids(file));
        }

        [Fact]
        public void SaveRefusesABadPort()
        {
            cCMN_CmnObjs CmnObjs = NewCmnObjs();
            cFormSettings form = new cFormSettings(CmnObjs);
            // An agent start port of 0 makes Save show [1011], keep the form open and write no
            // file.
            form.Controls.Find("Tbox_AgentStartIpPortNum", true)[0].Text = "0";

            Driven(() => Click(form, "Btn_Save"));

            Assert.False(form.IsDisposed);
            form.Dispose();
            Assert.Contains("[1011]", Assert.Single(Messages));
            Assert.False(File.Exists(CmnObjs.AppInfo.FILES_Settings_FN));
        }
    }
}
