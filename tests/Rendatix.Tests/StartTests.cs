using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.FormDialog;
using Rendatix.MtConnect.FormMain;
using Xunit;

// One test at a time: Mono's drawing library is not safe for windows on several threads at once, and
// cFormMain kills every process named agent.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Rendatix.Tests
{
    /// <summary>
    /// R1: the start-up steps of the splash, run by PririRio.exe itself from a copy in a temporary folder
    /// (the program finds its configuration and alarm definitions beside the exe). The copy leaves out the
    /// dialog symbols: the message dialogs then fail to open, which cCMN_Dialog passes over, so the start
    /// runs through unattended. The test ends the program once the start has done its work.
    /// </summary>
    public class StartTests : IDisposable
    {
        readonly string Temp = Path.Combine(Path.GetTempPath(), "PririRioStart" + Guid.NewGuid().ToString("N"));
        readonly string App;

        public StartTests()
        {
            App = Path.Combine(Temp, "app");
            Directory.CreateDirectory(App);
            foreach (string File in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory))
            {
                System.IO.File.Copy(File, Path.Combine(App, Path.GetFileName(File)));
            }
        }

        public void Dispose()
        {
            // rm, as MONO_IOMAP=all keeps Directory.Delete from seeing a folder name holding backslashes.
            Process.Start("rm", "-rf \"" + Temp + "\"").WaitForExit();
        }

        /// <summary>Starts the program in Temp and ends it once Done holds (or after 30 s).</summary>
        private void Start(Func<bool> Done)
        {
            ProcessStartInfo Info = new ProcessStartInfo("mono", "\"" + Path.Combine(App, "PririRio.exe") + "\"");
            Info.WorkingDirectory = Temp;
            Info.UseShellExecute = false;
            using (Process Program = Process.Start(Info))
            {
                for (int i = 0; i < 300 && !Done() && !Program.HasExited; i++)
                {
                    Thread.Sleep(100);
                }
                Thread.Sleep(500);
                if (!Program.HasExited)
                {
                    Program.Kill();
                    Program.WaitForExit();
                }
            }
        }

        [Fact]
        public void MissingConfiguration_IsWrittenWithDefaults_AndItsFolderIsCreated()
        {
            string ConfigFile = Path.Combine(App, "PririRio.configs");
            // The default folder is a Windows path: here it is created as one folder name in the working folder.
            Start(() => File.Exists(ConfigFile) && Directory.GetDirectories(Temp).Length == 2);

            cFILES_Configuration Written = new cFILES_Configuration();
            Assert.True(Written.Load(ConfigFile));
            Assert.Equal(new cFILES_Configuration.cItems().DefaultMtConnectFolder, Written.Items.DefaultMtConnectFolder);
            Assert.Equal(2, Directory.GetDirectories(Temp).Length);
        }

        [Fact]
        public void MalformedConfiguration_IsWrittenAgainWithDefaults()
        {
            string ConfigFile = Path.Combine(App, "PririRio.configs");
            File.WriteAllText(ConfigFile, "<cItems>");
            Start(() => Directory.GetDirectories(Temp).Length == 2);

            Assert.True(new cFILES_Configuration().Load(ConfigFile));
        }

        [Theory]
        [InlineData(eCMN_AgentMode.TYPE1)]
        [InlineData(eCMN_AgentMode.TYPE2)]
        public void Settings_AreLoaded_AndFoldersCleanedByAgentMode(eCMN_AgentMode Mode)
        {
            string MtConnect = Path.Combine(Temp, "mt");
            cFILES_Configuration Configuration = new cFILES_Configuration();
            Configuration.Items.DefaultMtConnectFolder = MtConnect;
            Configuration.Save(Path.Combine(App, "PririRio.configs"));
            foreach (string Folder in new[] { "AGENT/NC1", "AGENT/GONE", "TEMP/NC1" })
            {
                Directory.CreateDirectory(Path.Combine(MtConnect, Folder));
                File.WriteAllText(Path.Combine(MtConnect, Folder, "agent.log"), "x");
            }
            cFILES_Settings Settings = new cFILES_Settings();
            Settings.Items.NcInfoArrayList.Add(new cFILES_Settings.cNcInfo { Id = "NC1" });
            Settings.Items.System.AgentMode = Mode;
            Settings.Save(Path.Combine(MtConnect, "PririRio.settings"));

            // The TEMP folders are cleaned last.
            Start(() => !Directory.Exists(Path.Combine(MtConnect, "TEMP", "NC1")));

            Assert.Empty(Directory.GetDirectories(Path.Combine(MtConnect, "TEMP")));
            Assert.False(Directory.Exists(Path.Combine(MtConnect, "AGENT", "GONE")));
            // TYPE1 keeps the agent folder of each NC in the settings; TYPE2 clears them all.
            Assert.Equal(Mode == eCMN_AgentMode.TYPE1, Directory.Exists(Path.Combine(MtConnect, "AGENT", "NC1")));
        }

        [Fact]
        public void SecondInstance_IsRefused_AndLeavesTheFirstOnesFoldersAlone()
        {
            // Mono names a process after its runtime: a copy named PririRio names both instances as Windows does.
            string Runtime = Path.Combine(App, "PririRio");
            File.Copy(Process.GetCurrentProcess().MainModule.FileName, Runtime);
            string MtConnect = Path.Combine(Temp, "mt"), Work = Path.Combine(MtConnect, "TEMP", "NC1");
            cFILES_Configuration Configuration = new cFILES_Configuration();
            Configuration.Items.DefaultMtConnectFolder = MtConnect;
            Configuration.Save(Path.Combine(App, "PririRio.configs"));
            Directory.CreateDirectory(Path.Combine(MtConnect, "AGENT"));
            Directory.CreateDirectory(Work);
            cFILES_Settings Settings = new cFILES_Settings();
            Settings.Items.NcInfoArrayList.Add(new cFILES_Settings.cNcInfo { Id = "NC1" });
            Settings.Save(Path.Combine(MtConnect, "PririRio.settings"));
            ProcessStartInfo Info = new ProcessStartInfo(Runtime, "PririRio.exe") { WorkingDirectory = App, UseShellExecute = false };
            using (Process First = Process.Start(Info))
            {
                for (int i = 0; i < 300 && Directory.Exists(Work); i++)
                {
                    Thread.Sleep(100);
                }
                Directory.CreateDirectory(Work);
                using (Process Second = Process.Start(Info))
                {
                    bool Refused = Second.WaitForExit(30000);
                    if (!Refused) Second.Kill();
                    First.Kill();
                    Assert.True(Refused);
                }
            }
            Assert.True(Directory.Exists(Work));
        }

        [Fact]
        public void MtConnectFolderThatCannotBeCreated_EndsTheStart()
        {
            // A folder below an existing file cannot be created. Only the warning symbol is there: the folder error
            // dialog is passed over, and a start that went on would wait in its next dialog (settings not found).
            // The program ends by itself: no dialog and no main window waits.
            File.WriteAllText(Path.Combine(Temp, "file"), "x");
            Directory.CreateDirectory(Path.Combine(App, "Resources", "Symbol"));
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "Symbol", "Warning.png"), Path.Combine(App, "Resources", "Symbol", "Warning.png"));
            cFILES_Configuration Configuration = new cFILES_Configuration();
            Configuration.Items.DefaultMtConnectFolder = Path.Combine(Temp, "file", "mt");
            Configuration.Save(Path.Combine(App, "PririRio.configs"));
            ProcessStartInfo Info = new ProcessStartInfo("mono", "\"" + Path.Combine(App, "PririRio.exe") + "\"") { WorkingDirectory = Temp, UseShellExecute = false };
            using (Process Program = Process.Start(Info))
            {
                bool Ended = Program.WaitForExit(30000);
                if (!Ended) Program.Kill();
                Assert.True(Ended);
            }
        }

        [Fact]
        public void ShippedAlarmDefinitions_Load_AndNameAnAlarm()
        {
            cFILES_AlarmDef AlarmDef = new cFILES_AlarmDef();
            Assert.True(AlarmDef.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "alarmdef.csv")));
            Assert.Equal("SV0401 0002 Servo not ready", AlarmDef.GetAlarmMsg("0304010002"));
        }
    }

    /// <summary>R2: the main window's status list, as cFormMain fills it from the settings.</summary>
    public class MainWindowTests
    {
        [Fact]
        public void StatusList_ShowsEachEnabledNc_WithItsAgentAndAdapterPorts()
        {
            cCMN_CmnObjs CmnObjs = new cCMN_CmnObjs();
            cFILES_Settings.cItems Items = CmnObjs.FILES_Settings.Items;
            foreach (string Id in new[] { "NC1", "NC2", "NC3" })
            {
                Items.NcInfoArrayList.Add(new cFILES_Settings.cNcInfo { Id = Id, Enable = Id != "NC2" });
            }
            // TYPE1, agent on. Nothing listens here: the ports are only shown.
            Items.System.AgentStartIpPortNum = 5000;
            Items.System.AdapterStartIpPortNum = 7000;
            using (cFormMain Form = new cFormMain(CmnObjs))
            {
                ListView List = (ListView)Form.Controls.Find("LV_NcStatus", true)[0];
                Assert.Equal(new[] { "NC1 5000 7000", "NC3 5002 7002" }, List.Items.Cast<ListViewItem>()
                    .Select(Row => Row.SubItems[1].Text + " " + Row.SubItems[4].Text + " " + Row.SubItems[5].Text));
            }
        }
    }

    /// <summary>R6: the dialog table holds a text for every error id, in Japanese and in English, and an answer for each button.</summary>
    public class DialogTableTests
    {
        [Fact]
        public void EveryErrorId_HasAText_InBothLanguages()
        {
            cCMN_CmnObjs CmnObjs = new cCMN_CmnObjs();
            cCMN_Dialog Dialog = new cCMN_Dialog(CmnObjs);
            foreach (eCMN_Language Language in new[] { eCMN_Language.Japanese, eCMN_Language.English })
            {
                CmnObjs.Language = Language;
                foreach (eCMN_ErrorID Id in Enum.GetValues(typeof(eCMN_ErrorID)))
                {
                    // None stands for no error: its entry holds one empty text.
                    if (Id != eCMN_ErrorID.None)
                    {
                        Assert.NotEqual(string.Empty, Dialog.GetDialogStringChar(Id));
                    }
                }
            }
        }

        [Fact]
        public void FolderCreationError_ItsOnlyButtonQuit_AnswersFatal()
        {
            cCMN_CmnObjs CmnObjs = new cCMN_CmnObjs();
            CmnObjs.AppInfo.PictSymFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "Symbol");
            using (System.Windows.Forms.Timer Tmr = new System.Windows.Forms.Timer { Interval = 200 })
            {
                // Presses the dialog's button once it shows.
                Tmr.Tick += (s, e) =>
                {
                    foreach (cFormDialog Dlg in Application.OpenForms.OfType<cFormDialog>().Where(f => f.Visible).ToArray())
                    {
                        ((Button)Dlg.Controls.Find("Btn_D", true)[0]).PerformClick();
                    }
                };
                Tmr.Start();
                Assert.Equal(eCMN_ErrorResponse.Fatal, new cCMN_Dialog(CmnObjs).ConfirmDialogPostOption(eCMN_ErrorID.FolderCreateError, "mt"));
            }
        }
    }
}
