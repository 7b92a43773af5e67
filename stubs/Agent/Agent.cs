// Stand-in for the MTConnect agent that 004's cAgentControl starts through RunAgent.bat:
// "agent [debug|run] <agent.cfg>". Reads the agent.cfg (Key = Value lines, Name { ... } blocks,
// # comments), connects over TCP to every adapter of its Adapters block (Host, Port) and appends
// each SHDR line it receives ("timestamp|name|value...") to the file that logger_config's
// "output = file <path>" names. Reconnects while an adapter is not up. It serves no clients.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Threading;

namespace AgentStandIn
{
    public class CfgBlock
    {
        public Dictionary<string, string> Values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public List<KeyValuePair<string, CfgBlock>> Blocks = new List<KeyValuePair<string, CfgBlock>>();

        public string Get(string key, string fallback)
        {
            string v;
            return Values.TryGetValue(key, out v) ? v : fallback;
        }

        public CfgBlock Block(string name)
        {
            return Blocks.Where(b => b.Key.Equals(name, StringComparison.OrdinalIgnoreCase)).Select(b => b.Value).FirstOrDefault();
        }

        public static CfgBlock Parse(IEnumerable<string> lines)
        {
            var stack = new Stack<CfgBlock>();
            stack.Push(new CfgBlock());
            string pending = null;
            foreach (string raw in lines)
            {
                string line = raw.Split('#')[0].Trim();
                if (line.Length == 0) continue;
                if (line == "}")
                {
                    if (stack.Count > 1) stack.Pop();
                    continue;
                }
                int eq = line.IndexOf('=');
                if (eq >= 0)
                {
                    stack.Peek().Values[line.Substring(0, eq).Trim()] = line.Substring(eq + 1).Trim();
                    continue;
                }
                if (line.EndsWith("{"))
                {
                    string name = line.TrimEnd('{').Trim();
                    var block = new CfgBlock();
                    stack.Peek().Blocks.Add(new KeyValuePair<string, CfgBlock>(name.Length > 0 ? name : pending ?? "", block));
                    stack.Push(block);
                    pending = null;
                }
                else
                {
                    pending = line;
                }
            }
            return stack.ToArray().Last();
        }
    }

    public static class Program
    {
        static readonly object LogLock = new object();
        static string LogPath;

        public static int Main(string[] args)
        {
            string[] rest = args.SkipWhile(a => a == "debug" || a == "run").ToArray();
            string cfgPath = rest.Length > 0 ? rest[0] : "agent.cfg";
            CfgBlock cfg = CfgBlock.Parse(File.ReadAllLines(cfgPath));

            string output = (cfg.Block("logger_config") ?? new CfgBlock()).Get("output", "file agent.log");
            LogPath = output.StartsWith("file ") ? output.Substring(5).Trim() : null;

            var threads = new List<Thread>();
            foreach (var adapter in (cfg.Block("Adapters") ?? new CfgBlock()).Blocks)
            {
                string host = adapter.Value.Get("Host", "127.0.0.1");
                int port = int.Parse(adapter.Value.Get("Port", "7878"));
                var t = new Thread(() => Receive(host, port));
                t.Start();
                threads.Add(t);
            }
            threads.ForEach(t => t.Join());
            return 0;
        }

        static void Receive(string host, int port)
        {
            while (true)
            {
                try
                {
                    using (var client = new TcpClient(host, port))
                    using (var reader = new StreamReader(client.GetStream()))
                    {
                        string line;
                        // The stub only reads. It sends the adapter no "* PING", as the MTConnect
                        // agent does to set up heartbeats, so an adapter gets no heartbeat from
                        // it, and any protocol line it receives is logged like data.
                        while ((line = reader.ReadLine()) != null)
                            Log(line);
                    }
                }
                catch (Exception)
                {
                }
                Thread.Sleep(1000);
            }
        }

        static void Log(string line)
        {
            lock (LogLock)
            {
                if (LogPath == null)
                    Console.WriteLine(line);
                else
                    File.AppendAllText(LogPath, line + Environment.NewLine);
            }
        }
    }
}
