// Stand-in for the CNC machine (a device, not rebuilt) that 004_Rendatix's BComm code talks to.
// It listens on 127.0.0.1 and answers the request/reply framing that cBCommProtocol sends, from a
// temporary copy of a folder of NC files, so the shipped samples stay as they are.
// The NC folder shipped beside this file holds the files PririRio's sampling and BCommLib ask for,
// in the formats their readers parse: ALARM (E01), IO (H01), PDSP (P03, X01), WKCNTR (A01-B04),
// MCRSDD and MCRNM1 (macros C500-C999), PRD3 (C01, B0001-), PANEL (K01), SYSC99 (D01, U01),
// POSNM1 (work offsets H01, G54-G59, X01-X48), PLCDAT (M relays as bits, then D registers as
// 16-bit little-endian words) and PLCSIG (other PLC signals as rows "type,number,value").
// Reply codes (the two digits after the echoed header): 00 OK, 01 checksum error, 02 no such
// file, folder or signal, 03 bad name or data, 04 folder exists or is not empty.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace CncSim
{
    public class CncServer
    {
        private static readonly Encoding Bytes = Encoding.GetEncoding(28591);
        private readonly object Gate = new object();
        private TcpListener Listener;

        public readonly string Root;
        public int Port;

        public static int Main(string[] args)
        {
            int port;
            if (args.Length != 2 || !int.TryParse(args[0], out port) || !Directory.Exists(args[1]))
            {
                Console.Error.WriteLine("usage: CncSim.exe <port> <folder>");
                return 1;
            }
            CncServer sim = new CncServer(args[1]);
            sim.Start(port);
            Console.WriteLine("CncSim on 127.0.0.1:" + sim.Port + ", serving a copy of " + args[1] + " in " + sim.Root);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        public CncServer(string folder)
        {
            Root = Path.Combine(Path.GetTempPath(), "CncSim-" + Guid.NewGuid().ToString("N"));
            Copy(folder, Root);
        }

        private static void Copy(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string f in Directory.GetFiles(from)) File.Copy(f, Path.Combine(to, Path.GetFileName(f)));
            foreach (string d in Directory.GetDirectories(from)) Copy(d, Path.Combine(to, Path.GetFileName(d)));
        }

        /// <summary>Port 0 takes a free port; the port listened on is returned.</summary>
        public int Start(int port)
        {
            Listener = new TcpListener(IPAddress.Loopback, port);
            Listener.Start();
            Port = ((IPEndPoint)Listener.LocalEndpoint).Port;
            new Thread(Accept) { IsBackground = true }.Start();
            return Port;
        }

        public void Stop()
        {
            Listener.Stop();
            try { Directory.Delete(Root, true); } catch { }
        }

        private void Accept()
        {
            try
            {
                while (true)
                {
                    TcpClient client = Listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        /// <summary>One connection sends commands one after another; each has its own current folder.</summary>
        private void Serve(TcpClient client)
        {
            string cwd = "/";
            try
            {
                NetworkStream ns = client.GetStream();
                List<byte> p;
                while ((p = ReadCommand(ns)) != null)
                {
                    byte[] reply;
                    lock (Gate) reply = Answer(p, ref cwd);
                    ns.Write(reply, 0, reply.Length);
                }
            }
            catch
            {
            }
            client.Close();
        }

        private static List<byte> ReadCommand(NetworkStream ns)
        {
            List<byte> p = new List<byte>();
            byte[] buf = new byte[4096];
            while (true)
            {
                int n = ns.Read(buf, 0, buf.Length);
                if (n <= 0) return null;
                p.AddRange(buf.Take(n));
                int start = p.IndexOf((byte)'%');
                p.RemoveRange(0, start < 0 ? p.Count : start);
                if (Complete(p)) return p;
            }
        }

        /// <summary>
        /// A command is "%C", the command padded to 7, the name padded to 10, then (SAVBIN: a
        /// delimiter and the byte count) a delimiter and the body when it has one, then a delimiter,
        /// two checksum digits and "%". A text body has no length, so it ends where that footer ends.
        /// </summary>
        private static bool Complete(List<byte> p)
        {
            int n = p.Count;
            if (n < 23 || p[n - 1] != '%' || p[n - 4] != '\n') return false;
            if (Text(p, 2, 7).Trim() != "SAVBIN") return true;
            int lf1 = p.IndexOf((byte)'\n', 19), lf2 = p.IndexOf((byte)'\n', lf1 + 1);
            return lf2 > 0 && n >= lf2 + 1 + long.Parse(Text(p, lf1 + 1, lf2 - lf1 - 1).Trim()) + 4;
        }

        private static string Text(List<byte> p, int start, int length)
        {
            return Bytes.GetString(p.GetRange(start, length).ToArray());
        }

        /// <summary>
        /// "%R", the command's bytes 2 to 16 echoed, the code, a CRLF, then the body (a byte count
        /// line first when binary) and a CRLF, then the checksum: the low four bits of the sum of
        /// every byte after "%" up to the last LF, as two digits, and "%".
        /// </summary>
        private static byte[] Reply(List<byte> p, string code, byte[] body, bool binary)
        {
            MemoryStream r = new MemoryStream();
            r.Write(Bytes.GetBytes("%R"), 0, 2);
            r.Write(p.GetRange(2, 15).ToArray(), 0, 15);
            byte[] b = Bytes.GetBytes(code + "\r\n" + (body != null && binary ? body.Length + "\r\n" : ""));
            r.Write(b, 0, b.Length);
            if (body != null)
            {
                r.Write(body, 0, body.Length);
                r.Write(Bytes.GetBytes("\r\n"), 0, 2);
            }
            b = r.ToArray();
            int sum = 0;
            for (int i = 1; i < b.Length - 1; i++) sum += b[i];
            b = Bytes.GetBytes((sum % 16).ToString("00") + "%");
            r.Write(b, 0, b.Length);
            return r.ToArray();
        }

        private static byte[] Lines(IEnumerable<string> lines)
        {
            return Bytes.GetBytes(string.Concat(lines.Select(s => s + "\r\n")));
        }

        private byte[] Answer(List<byte> p, ref string cwd)
        {
            string cmd = Text(p, 2, 7).Trim(), name = Text(p, 9, 8).Trim();
            int d = p[19] == '\r' ? 2 : 1, lf = p.Count - 4, sum = 0;
            for (int i = 1; i < lf; i++) sum += p[i];
            if ((sum % 16).ToString("00") != Text(p, lf + 1, 2)) return Reply(p, "01", null, false);

            byte[] body = new byte[0];
            if (cmd == "SAVBIN")
            {
                int lf2 = p.IndexOf((byte)'\n', 19 + d);
                body = p.GetRange(lf2 + 1, lf - d + 1 - (lf2 + 1)).ToArray();
            }
            else if (lf - d + 1 > 19 + d)
            {
                body = p.GetRange(19 + d, lf - d + 1 - (19 + d)).ToArray();
            }
            string arg = Bytes.GetString(body), dir = Local(cwd);
            string file = name.IndexOfAny(new[] { '/', '\\' }) < 0 && name.Trim('.') != "" ? Path.Combine(dir, name) : null;
            string to = Resolve(cwd, arg);
            try
            {
                switch (cmd)
                {
                    case "LOD":
                    case "LODBIN":
                        if (file == null || !File.Exists(file)) return Reply(p, "02", null, false);
                        return Reply(p, "00", File.ReadAllBytes(file), cmd == "LODBIN");
                    case "SAV":
                    case "SAVBIN":
                        if (file == null) return Reply(p, "03", null, false);
                        Save(file, body);
                        return Reply(p, "00", null, false);
                    case "DEL":
                        if (file == null || !File.Exists(file)) return Reply(p, "02", null, false);
                        File.Delete(file);
                        return Reply(p, "00", null, false);
                    case "DRQALL":
                        return Reply(p, "00", Lines(Directory.GetFiles(dir).Select(Path.GetFileName).OrderBy(s => s)), false);
                    case "DRQPRAL":
                        return Reply(p, "00", Lines(Directory.GetFiles(dir).OrderBy(s => s).Select(f => Path.GetFileName(f) + "," + new FileInfo(f).Length)), false);
                    case "DRQALAL":
                        return Reply(p, "00", Lines(Directory.GetFiles(Root, "*", SearchOption.AllDirectories).OrderBy(s => s).Select(f =>
                            f.Substring(Root.Length).Replace('\\', '/') + "," + new FileInfo(f).Length + "," + File.GetLastWriteTime(f).ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture))), false);
                    case "FLDPWD":
                        return Reply(p, "00", Bytes.GetBytes(cwd), false);
                    case "FLDDRQ":
                        return Reply(p, "00", Lines(Directory.GetDirectories(dir).Select(Path.GetFileName).OrderBy(s => s)), false);
                    case "FLDCHG":
                        if (to == null || !Directory.Exists(Local(to))) return Reply(p, "02", null, false);
                        cwd = to;
                        return Reply(p, "00", null, false);
                    case "FLDMAKE":
                        if (to == null || to == "/") return Reply(p, "03", null, false);
                        if (Directory.Exists(Local(to)) || File.Exists(Local(to))) return Reply(p, "04", null, false);
                        Directory.CreateDirectory(Local(to));
                        return Reply(p, "00", null, false);
                    case "FLDDEL":
                        if (to == null || to == "/") return Reply(p, "03", null, false);
                        if (!Directory.Exists(Local(to))) return Reply(p, "02", null, false);
                        if (Directory.EnumerateFileSystemEntries(Local(to)).Any()) return Reply(p, "04", null, false);
                        Directory.Delete(Local(to));
                        return Reply(p, "00", null, false);
                    case "REDDATE":
                        return Reply(p, "00", Bytes.GetBytes(DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture)), false);
                    case "REDPLCD":
                    case "IOCREF":
                    case "WRTPLCD":
                        string value = Signal(name, cmd == "WRTPLCD" ? arg.Trim() : null);
                        if (value == null) return Reply(p, "02", null, false);
                        return Reply(p, "00", cmd == "WRTPLCD" ? null : Bytes.GetBytes(value), false);
                }
            }
            catch
            {
            }
            return Reply(p, "03", null, false);
        }

        private string Local(string folder)
        {
            return Path.Combine(Root, folder.TrimStart('/'));
        }

        /// <summary>"/" is the served folder; a path is absolute from it or relative to cwd; null when it would leave it.</summary>
        private static string Resolve(string cwd, string path)
        {
            List<string> parts = path.StartsWith("/") ? new List<string>() : cwd.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries).ToList();
            foreach (string s in path.Trim().Split(new[] { '/', '\\' }, StringSplitOptions.RemoveEmptyEntries))
            {
                if (s == "..")
                {
                    if (parts.Count == 0) return null;
                    parts.RemoveAt(parts.Count - 1);
                }
                else if (s != ".")
                {
                    parts.Add(s);
                }
            }
            return "/" + string.Join("/", parts);
        }

        /// <summary>
        /// The work offset and macro tables take the rows sent to them in place, by their first
        /// field (BCommLib sends only the rows it changed); any other file is replaced whole.
        /// </summary>
        private static void Save(string file, byte[] body)
        {
            string n = Path.GetFileName(file);
            if (!(n.StartsWith("POSN") || n.StartsWith("MCRN")) || !File.Exists(file))
            {
                File.WriteAllBytes(file, body);
                return;
            }
            List<string> rows = File.ReadAllLines(file, Bytes).Where(s => s != "").ToList();
            foreach (string row in Bytes.GetString(body).Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries))
            {
                int i = rows.FindIndex(s => s.Split(',')[0] == row.Split(',')[0]);
                if (i < 0) rows.Add(row); else rows[i] = row;
            }
            File.WriteAllBytes(file, Lines(rows));
        }

        /// <summary>
        /// Reads (value null) or writes one PLC signal named as BCommLib sends it: the type padded
        /// to 4, then the number (hexadecimal for X, Y, BX, BY). M relays and D registers live in
        /// PLCDAT, where cFILES_Plcdat reads them; other types in PLCSIG. Returns the value, or null
        /// when there is no such signal.
        /// </summary>
        private string Signal(string name, string value)
        {
            string type = name.Substring(0, 4).Trim();
            bool hex = type == "X" || type == "Y" || type == "BX" || type == "BY";
            int n = Convert.ToInt32(name.Substring(4).Trim(), hex ? 16 : 10);
            int v = value == null ? 0 : int.Parse(value);
            if ((hex || type == "M" || type.StartsWith("LM")) && (v < 0 || v > 1)) throw new FormatException();
            if (type == "M" || type == "D")
            {
                string f = Path.Combine(Root, "PLCDAT");
                byte[] b = File.ReadAllBytes(f);
                int i = type == "M" ? n / 8 : 1024 + n * 2, bit = 1 << (n % 8);
                if (n < 0 || n >= (type == "M" ? 8192 : 2048)) return null;
                if (value == null) return type == "M" ? ((b[i] & bit) != 0 ? "1" : "0") : ((short)(b[i] | b[i + 1] << 8)).ToString();
                if (type == "M")
                {
                    b[i] = (byte)(v == 1 ? b[i] | bit : b[i] & ~bit);
                }
                else
                {
                    b[i] = (byte)checked((short)v);
                    b[i + 1] = (byte)(v >> 8);
                }
                File.WriteAllBytes(f, b);
                return value;
            }
            string sig = Path.Combine(Root, "PLCSIG");
            List<string> rows = File.Exists(sig) ? File.ReadAllLines(sig, Bytes).Where(s => s != "").ToList() : new List<string>();
            int row = rows.FindIndex(s => s.Split(',')[0] == type && Convert.ToInt32(s.Split(',')[1], hex ? 16 : 10) == n);
            if (value == null) return row < 0 ? null : rows[row].Split(',')[2];
            if (row < 0) rows.Add(type + "," + name.Substring(4).Trim() + "," + v); else rows[row] = type + "," + rows[row].Split(',')[1] + "," + v;
            File.WriteAllBytes(sig, Lines(rows));
            return value;
        }
    }
}
