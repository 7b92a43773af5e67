/*
 * These tests drive one NC's sampling end to end against CncSim, which the constructor starts on a
 * port of its own choosing and Dispose stops before deleting the temporary MTConnect folder.
 * StartAndSubmit builds the common objects for a single NC, initialises the sampler, submits one
 * sample while holding the test's lock, runs the test's callback while sampling goes on, and then
 * polls IsStop. The result callback takes that same lock to store the result and call
 * NotifyAssert. The tests then check adapter lines, the written device file, the agent log, error
 * results and closed ports, and one test drives the data collector over two passes.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;
using CncSim;
using Rendatix.MtConnect.AgentControl;
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.DataCollector;
using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.ManageNcSample;
using Xunit;

namespace Rendatix.Tests
{
    /// <summary>
    /// R4/R5: Start and Stop as cFormMain joins them (cManageNcSample: Initialze, Submit, NotifyAssert on
    /// the result, Stop, then cAgentControl.AllProcessClean), against CncSim on a free loopback port.
    /// </summary>
    public class SamplingTests : IDisposable
    {
        // The MTConnect folder's name holds a space, as a chosen folder may.
        readonly string Temp = Path.Combine(Path.GetTempPath(), "PririRio Sampling" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The NC files CncSim serves sit five folders above the test output; tests rename or
        /// delete files in this root through Cnc.Root.
        /// </summary>
        readonly CncServer Cnc = new CncServer(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "CncSim", "NC"));
        /// <summary>
        /// With a single NC this start port is the adapter's own port, so the tests connect to it
        /// directly.
        /// </summary>
        readonly int AdapterPort = FreePort();
        readonly int CncPort;
        cManageNcSample Sample;
        /// <summary>
        /// Set only by the result callback, under lock(this).
        /// </summary>
        cCMN_NcSamplingResult Result;

        public SamplingTests()
        {
            // Start(0) hands back the port CncSim actually bound, and the tests use it as the NC's
            // port.
            CncPort = Cnc.Start(0);
        }

        public void Dispose()
        {
            Cnc.Stop();
            // Recursive, so the agent folders and device files written under Temp go too.
            Directory.Delete(Temp, true);
        }

        static int FreePort()
        {
            // Port 0 lets the system pick an unused loopback port; stopping the listener frees it
            // again for whoever uses the number.
            TcpListener Free = new TcpListener(IPAddress.Loopback, 0);
            Free.Start();
            int Port = ((IPEndPoint)Free.LocalEndpoint).Port;
            Free.Stop();
            return Port;
        }

        /// <summary>Start with one NC (macro 500 and D0 published), then one sample submitted.</summary>
        private void StartAndSubmit(eCMN_AgentMode Mode, int NcPort, bool AgentEnable, Action WhileSampling)
        {
            cCMN_CmnObjs CmnObjs = new cCMN_CmnObjs();
            string Base = AppDomain.CurrentDomain.BaseDirectory;
            CmnObjs.AppInfo.FILES_BaseAgentCfg_FN = Path.Combine(Base, "base_agent.cfg");
            CmnObjs.AppInfo.FILES_BaseRendatixXml_FN = Path.Combine(Base, "base_rendatix.xml");
            CmnObjs.AppInfo.SetMtConnectFolder(Temp);
            // The test host runs from elsewhere: the program's folder is Temp/PririRio.
            CmnObjs.AppInfo.AgentExecFolder = Path.Combine(Temp, "PririRio", "Agent");
            CmnObjs.FILES_Configuration.Items.WaitAgentStartUp = 0;
            cFILES_Settings.cItems Items = CmnObjs.FILES_Settings.Items;
            // The Id NC1 names the AGENT/NC1 folder and prefixes device ids such as NC1_macro_500.
            Items.NcInfoArrayList.Add(new cFILES_Settings.cNcInfo { Id = "NC1", NameOrIpAddress = "127.0.0.1", IpPortNum = NcPort });
            Items.System.AgentEnable = AgentEnable;
            Items.System.AgentMode = Mode;
            Items.System.AgentStartIpPortNum = FreePort();
            Items.System.AdapterStartIpPortNum = AdapterPort;
            // The first macro and D register entries come out as macro_500 and plc_d0000.
            Items.MacroList[0] = true;
            Items.Plc_DRegisterList[0] = true;
            CmnObjs.DataItemInfo.CheckCount();

            // As cFormMain's Invoke onto its UI thread, the result waits until Submit has returned.
            Sample = new cManageNcSample(CmnObjs, Arg => { lock (this) { Result = (cCMN_NcSamplingResult)Arg; Sample.NotifyAssert(); } });
            Assert.Equal(1, Sample.Initialze());
            int Idx;
            // Submit must succeed; the index it returns is not used further.
            lock (this) Assert.True(Sample.Submit(out Idx));
            // Runs on the test thread while sampling continues: the place to read adapter output
            // or wait on the agent log.
            WhileSampling();
            while (!Sample.IsStop)
            {
                Thread.Sleep(10);
            }
        }

        [Theory]
        [InlineData(eCMN_AgentMode.TYPE1, "AGENT/NC1/rendatix.xml")]
        [InlineData(eCMN_AgentMode.TYPE2, "AGENT/rendatix.xml")]
        public void Start_ServesSampledValuesOnTheAdapterPort_Stop_ClosesIt(eCMN_AgentMode Mode, string DeviceFile)
        {
            // Collects each adapter line read, for the checks below.
            StringBuilder Lines = new StringBuilder();
            StartAndSubmit(Mode, CncPort, false, () =>
            {
                using (TcpClient Agent = new TcpClient("127.0.0.1", AdapterPort))
                {
                    // A 20 s receive timeout makes a silent adapter fail the test instead of
                    // blocking it.
                    Agent.ReceiveTimeout = 20000;
                    StreamReader Reader = new StreamReader(Agent.GetStream());
                    // The sampled batch ends with the D registers.
                    for (string Line = ""; !Line.EndsWith("|plc_d0000|1234"); Lines.AppendLine(Line))
                    {
                        // Trace: Line starts as "", so the loop reads a line and then appends it;
                        // the line ending in |plc_d0000|1234 is appended before the test stops the
                        // loop, and the empty start value is never appended.
                        Line = Reader.ReadLine();
                    }
                }
            });
            Assert.Equal(cCMN_NcSamplingResult.eSummaryResult.OK, Result.SummaryResult);
            Assert.Contains("|avail|AVAILABLE", Lines.ToString());
            Assert.Contains("|path_feedrate|1200", Lines.ToString());
            Assert.Contains("|path_position_actual|125.000 -40.500 10.250", Lines.ToString());
            Assert.Contains("|part_count_all_01|37", Lines.ToString());
            Assert.Contains("|macro_500|12.5", Lines.ToString());

            // TYPE1 writes one device file per NC folder, while TYPE2 writes a single shared file.
            string Device = File.ReadAllText(Path.Combine(Temp, DeviceFile));
            // LoadXml throws on malformed XML, which fails the test.
            new XmlDocument().LoadXml(Device);
            Assert.DoesNotContain("%", Device);
            Assert.Contains("id=\"NC1_macro_500\"", Device);
            Assert.Contains("id=\"NC1_plc_d0000\"", Device);

            Sample.Stop();
            // Once stopped, nothing listens on the adapter port, so connecting throws.
            Assert.Throws<SocketException>(() => new TcpClient("127.0.0.1", AdapterPort));
        }

        [Fact]
        public void StartWithTheAgent_RunsItThroughCmd_AndItsLogGetsTheNcsLines()
        {
            // cAgentControl runs "cmd.exe /c RunAgent.bat" (cmd.exe found along PATH) in the Agent folder beside the
            // program, here started from its own folder.
            string Program = Path.Combine(Temp, "PririRio"), Agent = Path.Combine(Program, "Agent");
            // In TYPE1 the agent writes its log in the NC's own folder.
            string Log = Path.Combine(Temp, "AGENT", "NC1", "agent.log");
            Directory.CreateDirectory(Agent);
            foreach (string Name in new[] { "agent.exe", "RunAgent.bat", "cmd.exe" })
            {
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name), Path.Combine(Agent, Name));
            }
            // The copied cmd.exe must be executable on this host for the program to run it.
            Process.Start("chmod", "+x \"" + Path.Combine(Agent, "cmd.exe") + "\"").WaitForExit();
            string Current = Environment.CurrentDirectory, SearchPath = Environment.GetEnvironmentVariable("PATH");
            Environment.CurrentDirectory = Program;
            // Putting Agent first on PATH makes this cmd.exe the one found, and the program's
            // folder becomes the working folder.
            Environment.SetEnvironmentVariable("PATH", Agent + Path.PathSeparator + SearchPath);
            try
            {
                StartAndSubmit(eCMN_AgentMode.TYPE1, CncPort, true, () =>
                {
                    // Waits up to 300 × 100 ms = 30 s for the agent log to hold the last sampled
                    // line.
                    for (int i = 0; i < 300 && !(File.Exists(Log) && File.ReadAllText(Log).Contains("|plc_d0000|1234")); i++)
                    {
                        Thread.Sleep(100);
                    }
                });
            }
            finally
            {
                // The finally block puts the folder and PATH back and ends the sampler and agent
                // processes even when the wait fails, before the log is checked.
                Environment.CurrentDirectory = Current;
                Environment.SetEnvironmentVariable("PATH", SearchPath);
                Sample.Stop();
                new cAgentControl(new cCMN_CmnObjs(), Temp).AllProcessClean();
            }
            Assert.Contains("|plc_d0000|1234", File.ReadAllText(Log));
            Assert.Contains("|macro_500|12.5", File.ReadAllText(Log));
        }

        [Theory]
        [InlineData("ALARM")]
        [InlineData("PLCDAT")]
        [InlineData("IO")]
        [InlineData("PDSP")]
        [InlineData("WKCNTR")]
        [InlineData("MCRSDD")]
        [InlineData("PRD3")]
        [InlineData("PANEL")]
        public void AFileTheNcLacksForAPass_IsSampledAtTheNext(string Name)
        {
            // The NC answers 02 (no such file) in one pass and has the file again in the next, as cAdapterControl's passes run.
            string Served = Path.Combine(Cnc.Root, Name);
            // Renamed instead of deleted, so the same file can be served again in the next pass.
            File.Move(Served, Served + ".kept");
            // CreateDirectory returns the folder even when it already exists.
            cDCOL_DataCollector Collector = new cDCOL_DataCollector(new cDCOL_DataCollector.cConfig("127.0.0.1", CncPort, 10000, Directory.CreateDirectory(Temp).FullName), 1);
            Assert.Equal(cCMN_NcSamplingResult.eSummaryResult.OK, Collector.Connect().SummaryResult);
            // The connection succeeds, but a pass with the file missing does not give OK.
            Assert.NotEqual(cCMN_NcSamplingResult.eSummaryResult.OK, Collector.Receive().SummaryResult);
            File.Move(Served + ".kept", Served);
            // A fresh Connect and Receive after the file is back both give OK.
            Assert.Equal(cCMN_NcSamplingResult.eSummaryResult.OK, Collector.Connect().SummaryResult);
            Assert.Equal(cCMN_NcSamplingResult.eSummaryResult.OK, Collector.Receive().SummaryResult);
            Collector.Disconnect();
        }

        [Fact]
        public void AnNcOnAClosedPort_GivesCommErrorConnectError()
        {
            // A port just freed has no listener, so the connection to the NC fails.
            StartAndSubmit(eCMN_AgentMode.TYPE1, FreePort(), false, () => { });
            Sample.Stop();
            Assert.Equal(cCMN_NcSamplingResult.eSummaryResult.CommError, Result.SummaryResult);
            Assert.Equal(Rendatix.BCommLib.Result.ConnectError, Result.BCommResult);
        }

        [Fact]
        public void AnNcWithoutItsAlarmFile_GivesAnError_AndItsConnectionIsClosed()
        {
            // Without ALARM the NC answers that the file does not exist.
            File.Delete(Path.Combine(Cnc.Root, "ALARM"));
            StartAndSubmit(eCMN_AgentMode.TYPE1, CncPort, false, () => { });
            Sample.Stop();
            Assert.NotEqual(cCMN_NcSamplingResult.eSummaryResult.OK, Result.SummaryResult);
            // After Stop, no established TCP connection to CncSim's port remains.
            Assert.DoesNotContain(IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpConnections(),
                Connection => Connection.RemoteEndPoint.Port == CncPort && Connection.State == TcpState.Established);
        }
    }
}
