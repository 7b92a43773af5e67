/*
 * Exercises BCommLib's public calls against a CncSim server on a free loopback port, which serves
 * the NC folder of the source tree. xUnit builds a new instance for every test, so each test gets
 * its own server, its own opened library object and its own empty temporary working folder, all
 * released again in Dispose. Calls that return text write into a MemoryStream, which Text checks
 * for Result.OK and reads as ASCII.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading.Tasks;
using CncSim;
using Rendatix.BCommLib;
using Xunit;
using Lib = Rendatix.BCommLib.BCommLib;

namespace Rendatix.Tests
{
    /// <summary>BCommLib's public calls (jobs B1-B5) over the network against CncSim on a free loopback port.</summary>
    public class BCommLibTests : IDisposable
    {
        private readonly CncServer Cnc = new CncServer(NcFolder());
        private readonly Lib lib = new Lib();
        private readonly string Work = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName;
        /// <summary>
        /// Receives the error detail of each call; the tests check it only after ResponseAbnormal:
        /// 2 for a deleted program, 4 for a folder that still holds a file.
        /// </summary>
        private int cause;

        /// <summary>
        /// [CallerFilePath] makes the compiler pass this source file's path, so the folder is found
        /// in the source tree wherever the tests run.
        /// </summary>
        private static string NcFolder([CallerFilePath] string me = "")
        {
            return Path.Combine(Path.GetDirectoryName(me), "..", "..", "stubs", "CncSim", "NC");
        }

        public BCommLibTests()
        {
            Assert.Equal(Result.OK, lib.Config(Device.Network, "127.0.0.1", Cnc.Start(0), Work));
            Assert.Equal(Result.OK, lib.Open());
        }

        public void Dispose()
        {
            lib.Close();
            Cnc.Stop();
            Directory.Delete(Work, true);
        }

        private string Text(Func<MemoryStream, Result> call)
        {
            MemoryStream ms = new MemoryStream();
            Assert.Equal(Result.OK, call(ms));
            return Encoding.ASCII.GetString(ms.ToArray());
        }

        [Fact]
        public void B1_OpenReachesTheControllerOrReportsWhy()
        {
            Assert.Equal("K01,2\r\n", Text(ms => lib.Receive("PANEL", ms, ref cause)));
            Lib other = new Lib();
            Assert.Equal(Result.NoWorkingFolder, other.Open());
            // Port 0 takes a free port, which is closed again at once, so nothing listens there
            // and Open reports ConnectError.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            other.Config(Device.Network, "127.0.0.1", port, Work);
            Assert.Equal(Result.ConnectError, other.Open());
            Assert.Equal(Result.NotOpend, other.Receive("PANEL", new MemoryStream(), ref cause));
        }

        [Fact]
        public void B2_AReplyWithBytesBeforeItsStartMark_IsTaken()
        {
            // A connection to CncSim that gets a line end ahead of the reply.
            TcpListener nc = new TcpListener(IPAddress.Loopback, 0);
            nc.Start();
            Task.Run(() =>
            {
                using (TcpClient client = nc.AcceptTcpClient())
                using (TcpClient sim = new TcpClient("127.0.0.1", Cnc.Port))
                {
                    // CR LF reaches the library ahead of any reply; after that the relay copies
                    // replies back asynchronously and passes requests on to CncSim.
                    client.GetStream().Write(new byte[] { 13, 10 }, 0, 2);
                    sim.GetStream().CopyToAsync(client.GetStream());
                    // Blocks until the library closes its side at other.Close(), then both clients
                    // are disposed.
                    client.GetStream().CopyTo(sim.GetStream());
                }
            });
            Lib other = new Lib();
            other.Config(Device.Network, "127.0.0.1", ((IPEndPoint)nc.LocalEndpoint).Port, Work);
            Assert.Equal(Result.OK, other.Open());
            Assert.Equal("K01,2\r\n", Text(ms => other.Receive("PANEL", ms, ref cause)));
            other.Close();
            nc.Stop();
        }

        [Fact]
        public void B2_SendListReceiveDelete()
        {
            // 37 ('%'), LF, NUL, CR and 255 must come back unchanged from a binary transfer.
            byte[] bin = { 37, 10, 0, 13, 255 };
            Assert.Equal(Result.OK, lib.Send("O1234", new MemoryStream(Encoding.ASCII.GetBytes("G00X1.\r\nM30\r\n")), ref cause));
            Assert.Equal(Result.OK, lib.BinSend("P1", new MemoryStream(bin), ref cause));
            // Contains, since CncSim's folder holds programs of its own; the two sent ones must
            // stand next to each other.
            Assert.Contains("O1234\r\nP1\r\n", Text(ms => lib.RequestDirectory(ms, ref cause)));
            // Name and size: 13 bytes for the text (6 + 2 + 3 + 2) and 5 for the binary data.
            Assert.Contains("O1234,13\r\nP1,5\r\n", Text(ms => lib.GetDirectoryDetail(ms, ref cause)));
            Assert.Equal("G00X1.\r\nM30\r\n", Text(ms => lib.Receive("O1234", ms, ref cause)));
            MemoryStream got = new MemoryStream();
            Assert.Equal(Result.OK, lib.BinReceive("P1", got, ref cause));
            Assert.Equal(bin, got.ToArray());
            Assert.Equal(Result.OK, lib.BinSend("P2", new MemoryStream(), ref cause));
            Assert.Equal(Result.OK, lib.BinReceive("P2", got = new MemoryStream(), ref cause));
            Assert.Equal(0, got.Length);
            Assert.Equal(Result.OK, lib.Delete("O1234", out cause));
            Assert.Equal(Result.ResponseAbnormal, lib.Receive("O1234", new MemoryStream(), ref cause));
            Assert.Equal(2, cause);
        }

        [Fact]
        public void B3_MakeChangeIntoAndDeleteAFolder()
        {
            Assert.Equal(Result.OK, lib.MakeFolder("SUB", ref cause));
            Assert.Equal(Result.OK, lib.ChangeFolder("SUB", ref cause));
            // Paths start at the root: the current folder reads /SUB and the listing names the
            // file /SUB/O1 with size 1.
            Assert.Equal("/SUB", Text(ms => lib.GetCurrentFolder(ms, ref cause)));
            Assert.Equal(Result.OK, lib.Send("O1", new MemoryStream(new byte[] { 65 }), ref cause));
            Assert.Contains("/SUB/O1,1,", Text(ms => lib.RequestDirectory2(ms, ref cause)));
            Assert.Equal(Result.OK, lib.ChangeFolder("/", ref cause));
            Assert.Equal("SUB\r\n", Text(ms => lib.GetFolderList(ms, ref cause)));
            Assert.Equal(Result.ResponseAbnormal, lib.DeleteFolder("SUB", ref cause));
            Assert.Equal(4, cause);
            Assert.Equal(Result.OK, lib.ChangeFolder("SUB", ref cause));
            Assert.Equal(Result.OK, lib.Delete("O1", out cause));
            // .. leads back to the root, where the now empty SUB can be deleted.
            Assert.Equal(Result.OK, lib.ChangeFolder("..", ref cause));
            Assert.Equal(Result.OK, lib.DeleteFolder("SUB", ref cause));
            Assert.Equal("", Text(ms => lib.GetFolderList(ms, ref cause)));
        }

        [Fact]
        public void B4_PlcRangeWrittenReadsBack()
        {
            // D20 to D22 take a negative value and one above 255, and read back unchanged.
            Lib.IODBPMC pmc = new Lib.IODBPMC(3) { type_a = Lib.IODBPMC.TYPEA.D, datano_s = 20, datano_e = 22 };
            pmc.data = new[] { 1, -2, 300 };
            Assert.Equal(Result.OK, lib.PmcWrpmcrng(pmc, ref cause));
            Lib.IODBPMC back = new Lib.IODBPMC();
            Assert.Equal(Result.OK, lib.PmcRdpmcrng(Lib.IODBPMC.TYPEA.D, 20, 22, ref back, ref cause));
            Assert.Equal(pmc.data, back.data);
            // X26 and BX  181 are read without being written, so 1 and "0" are values CncSim
            // already holds.
            Assert.Equal(Result.OK, lib.PmcRdpmcrng(Lib.IODBPMC.TYPEA.X, 26, 26, ref back, ref cause));
            Assert.Equal(1, back.data[0]);
            Assert.Equal("0", Text(ms => lib.GetSignalStatus("BX  181", ms, ref cause)));
            Lib.IODBPMC bits = new Lib.IODBPMC(1) { type_a = Lib.IODBPMC.TYPEA.Y, datano_s = 16, datano_e = 16 };
            bits.data[0] = 2;
            // Writing 2 to Y16 is refused with DataError, where the D range took 300.
            Assert.Equal(Result.DataError, lib.PmcWrpmcrng(bits, ref cause));
        }

        [Fact]
        public void B5_OffsetMacroAndDate()
        {
            Lib.IODBZOFS z = new Lib.IODBZOFS { datano = 2, type = lib.ALL_AXES, data = new[] { 1.5, -2, 3, 4, 5, 6 } };
            Assert.Equal(Result.OK, lib.CncWrzofs(z, ref cause));
            Lib.IODBZOFS back = new Lib.IODBZOFS();
            // -1 as the axis argument reads all six values written with ALL_AXES.
            Assert.Equal(Result.OK, lib.CncRdzofs(2, -1, ref back, ref cause));
            Assert.Equal(z.data, back.data);
            // -120.5 comes from neither write: it is a value CncSim already holds, given by
            // CncRdzofs2 and, through the array passed by ref, by CncRdzofs3, which returns 0.
            Assert.Equal(-120.5, lib.CncRdzofs2()[1]);
            double[] xyz = new double[3];
            Assert.Equal(0, lib.CncRdzofs3(ref xyz));
            Assert.Equal(-120.5, xyz[1]);
            // Macro 510 set to 7.25 with the null flag off reads back the same value, not null.
            Assert.Equal(Result.OK, lib.CncWrmacro(510, 7.25, false, ref cause));
            Lib.ODBM m = new Lib.ODBM();
            Assert.Equal(Result.OK, lib.CncRdmacro(510, ref m, ref cause));
            Assert.Equal(7.25, m.mcr_val);
            Assert.False(m.nul_val);
            string feed;
            Assert.Equal(Result.OK, lib.GetSpecificFieldValue("PDSP", "X01", 1, out feed, ref cause));
            Assert.Equal("1200", feed);
            DateTime dt = DateTime.MinValue;
            Assert.Equal(Result.OK, lib.CncGettimer(ref dt, ref cause));
            // The controller's clock must be within a minute of local time; Duration makes the
            // difference positive.
            Assert.True((DateTime.Now - dt).Duration() < TimeSpan.FromMinutes(1));
        }
    }
}
