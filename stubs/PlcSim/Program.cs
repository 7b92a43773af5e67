// Stand-in for an S7 PLC (a device), for S7 Backup and S7BackupCmd. Start: PlcSim.exe <port> <folder>
// Listens on 127.0.0.1:<port> and speaks the line protocol of the PLC library stand-in
// (stubs/DotNetSiemensPLCToolBoxLibrary/PLCConnection.cs). The blocks are loaded from the *.mc7 files
// of <folder> (byte form: see MC7Converter.cs of the library stand-in; the header names the block),
// the marker bytes from M.bin. The CPU sits in rack 0, slot 2, at MPI address 2. Downloads and the
// run state are kept while the program runs; the folder is never written.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;

class PlcSim
{
    static readonly object Lock = new object();
    static readonly SortedDictionary<string, byte[]> Blocks = new SortedDictionary<string, byte[]>();
    static byte[] Markers;
    static bool Running = true;
    static readonly string[] TypeNames = { "", "OB", "DB", "SDB", "FC", "SFC", "FB", "SFB" };

    static int Main(string[] args)
    {
        if (args.Length != 2)
        {
            Console.Error.WriteLine("usage: PlcSim.exe <port> <folder>");
            return 1;
        }
        foreach (var file in Directory.GetFiles(args[1], "*.mc7"))
            Store(File.ReadAllBytes(file));
        Markers = File.ReadAllBytes(Path.Combine(args[1], "M.bin"));
        var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
        listener.Start();
        Console.WriteLine("PlcSim listening on 127.0.0.1:{0} with {1}, {2} marker bytes", args[0], string.Join(" ", Blocks.Keys), Markers.Length);
        while (true)
        {
            var client = listener.AcceptTcpClient();
            new Thread(() => Serve(client)) { IsBackground = true }.Start();
        }
    }

    static void Serve(TcpClient client)
    {
        using (client)
        {
            var stream = client.GetStream();
            var reader = new StreamReader(stream);
            var writer = new StreamWriter(stream) { NewLine = "\n", AutoFlush = true };
            bool greeted = false;
            try
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    var a = line.Split(' ');
                    string answer;
                    try
                    {
                        if (!greeted && a[0] != "HELLO") throw new InvalidOperationException("not connected");
                        lock (Lock) answer = Handle(a);
                        greeted = true;
                    }
                    catch (Exception ex)
                    {
                        answer = "ERR " + ex.Message;
                    }
                    Console.WriteLine("{0} -> {1}", Shorten(line), Shorten(answer));
                    writer.WriteLine(answer);
                }
            }
            catch (IOException)
            {
                // the client went away
            }
        }
    }

    static string Handle(string[] a)
    {
        switch (a[0])
        {
            case "HELLO":
                if (a[1] != "0" || a[2] != "2" || (a.Length > 3 && a[3] != "2"))
                    throw new InvalidOperationException("no CPU at rack " + a[1] + ", slot " + a[2] + (a.Length > 3 ? ", MPI " + a[3] : ""));
                return "OK";
            case "LIST":
                return "OK " + string.Join(" ", Blocks.Keys);
            case "READ":
                return "OK " + Convert.ToBase64String(Block(a[1]));
            case "WRITE":
                Store(Convert.FromBase64String(a[1]));
                return "OK";
            case "READDATA":
            {
                int start = int.Parse(a[2]), count = int.Parse(a[3]);
                int offset = AreaOffset(a[1], start, count);
                return "OK " + Convert.ToBase64String(Area(a[1]).Skip(offset).Take(count).ToArray());
            }
            case "WRITEDATA":
            {
                var values = Convert.FromBase64String(a[3]);
                Array.Copy(values, 0, Area(a[1]), AreaOffset(a[1], int.Parse(a[2]), values.Length), values.Length);
                return "OK";
            }
            case "SZL":
                if (a[1] != "20") throw new InvalidOperationException("SZL " + a[1] + " not supported");
                // Only SZL id 20 is answered, with one fixed dataset whose count is the marker
                // byte length; a real CPU serves many SZL lists.
                return "OK 8:" + Markers.Length;
            case "STATE":
                return Running ? "OK RUN" : "OK STOP";
            case "START":
                Running = true;
                return "OK";
            case "STOP":
                Running = false;
                return "OK";
            // COMPRESS only answers OK and moves nothing, where a real CPU compresses its memory.
            case "COMPRESS":
                return "OK";
            default:
                throw new InvalidOperationException("unknown request " + a[0]);
        }
    }

    // Keeps a block under its name, from the header: [0x70][type][number hi][number lo][length hi][length lo]
    static void Store(byte[] block)
    {
        if (block.Length < 6 || block[0] != 0x70 || block[1] < 1 || block[1] >= TypeNames.Length
            || (block[4] << 8 | block[5]) != block.Length - 6)
            throw new InvalidDataException("invalid block");
        lock (Lock) Blocks[TypeNames[block[1]] + (block[2] << 8 | block[3])] = block;
    }

    static byte[] Block(string name)
    {
        byte[] block;
        if (!Blocks.TryGetValue(name.ToUpperInvariant(), out block)) throw new InvalidOperationException("block " + name + " does not exist");
        return block;
    }

    // The marker bytes, or a data block whose current values follow its interface.
    static byte[] Area(string area)
    {
        if (area != "M" && !area.StartsWith("DB")) throw new InvalidOperationException("no data area " + area);
        return area == "M" ? Markers : Block(area);
    }

    static int AreaOffset(string area, int start, int count)
    {
        var bytes = Area(area);
        int first = area == "M" ? 0 : 8 + (bytes[6] << 8 | bytes[7]);
        if (start < 0 || count < 0 || first + start + count > bytes.Length)
            throw new InvalidOperationException("address out of range: " + area + " " + start + ", " + count + " bytes");
        return first + start;
    }

    static string Shorten(string s)
    {
        return s.Length > 60 ? s.Substring(0, 57) + "..." : s;
    }
}
