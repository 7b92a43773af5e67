// Stand-in for the PLC connection of the PLC communication library (DotNetSiemensPLCToolBoxLibrary).
// Written from the callers in this repository only. It talks to the PLC stand-in (stubs/PlcSim)
// over TCP with one text line per request and per answer:
//   request  COMMAND [ARG ...]            answer  OK [RESULT ...]  or  ERR message
//   HELLO rack slot [mpi]  LIST  READ FC1  WRITE <base64 block>  READDATA M|DBn start count
//   WRITEDATA M|DBn start <base64>  SZL id index  STATE  START  STOP  COMPRESS
// ISO_over_TCP connects to CpuIP:Port. MPI goes through a serial adapter, a device: the environment
// variable S7_MPI_ADAPTER (host:port) names where its stand-in listens.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using DotNetSiemensPLCToolBoxLibrary.Communication.S7_xxx;
using DotNetSiemensPLCToolBoxLibrary.DataTypes;

namespace DotNetSiemensPLCToolBoxLibrary.Communication
{
    public class PLCConnection
    {
        public const string MpiAdapterVariable = "S7_MPI_ADAPTER";

        // One request and its answer at a time: the state poll of the window may run while an
        // upload uses the same connection.
        private readonly object _lock = new object();
        private TcpClient _client;
        private StreamReader _reader;
        private StreamWriter _writer;

        public PLCConnectionConfiguration Configuration { get; private set; }

        public bool Connected
        {
            get { lock (_lock) return _client != null && _client.Connected; }
        }

        public PLCConnection(PLCConnectionConfiguration configuration)
        {
            Configuration = configuration;
            // A changed configuration drops the open connection, so the next call connects anew.
            configuration.PropertyChanged += (sender, e) => Disconnect();
        }

        public void Connect()
        {
            lock (_lock)
            {
                if (_client != null && _client.Connected) return;
                Disconnect();
                var c = Configuration;
                string host = c.CpuIP;
                int port = c.Port;
                string hello = "HELLO " + c.CpuRack + " " + c.CpuSlot;
                if (c.ConnectionType == LibNodaveConnectionTypes.MPI_über_Serial_Adapter)
                {
                    string adapter = Environment.GetEnvironmentVariable(MpiAdapterVariable);
                    int colon = adapter == null ? -1 : adapter.LastIndexOf(':');
                    if (colon < 0)
                        throw new IOException(string.Format("No MPI adapter answers on {0} ({1}=host:port names the adapter)", c.ComPort, MpiAdapterVariable));
                    host = adapter.Substring(0, colon);
                    port = int.Parse(adapter.Substring(colon + 1));
                    hello += " " + c.CpuMpi;
                }
                var client = new TcpClient();
                try
                {
                    var connecting = client.BeginConnect(host, port, null, null);
                    if (!connecting.AsyncWaitHandle.WaitOne(c.TimeoutIPConnect))
                        throw new TimeoutException(string.Format("No connection to {0}:{1} within {2}", host, port, c.TimeoutIPConnect));
                    client.EndConnect(connecting);
                    int timeout = (int)c.Timeout.TotalMilliseconds;
                    client.ReceiveTimeout = timeout;
                    client.SendTimeout = timeout;
                    _client = client;
                    var stream = client.GetStream();
                    _reader = new StreamReader(stream, Encoding.ASCII);
                    _writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\n", AutoFlush = true };
                    Request(hello);
                }
                catch
                {
                    Disconnect();
                    client.Close();
                    throw;
                }
            }
        }

        public void Disconnect()
        {
            lock (_lock)
            {
                if (_client != null) _client.Close();
                _client = null;
                _reader = null;
                _writer = null;
            }
        }

        // Sends one request, connecting first when no connection is open, and returns the answer
        // after "OK".
        private string Request(string line)
        {
            lock (_lock)
            {
                if (_client == null || !_client.Connected) Connect();
                string answer;
                try
                {
                    _writer.WriteLine(line);
                    answer = _reader.ReadLine();
                }
                catch
                {
                    Disconnect();
                    throw;
                }
                if (answer == null)
                {
                    Disconnect();
                    throw new IOException("The PLC closed the connection");
                }
                if (answer.StartsWith("ERR")) throw new IOException("PLC: " + answer.Substring(3).Trim());
                return answer.Length > 2 ? answer.Substring(3) : "";
            }
        }

        public List<PLCBlockName> PLCListBlocks2()
        {
            return Request("LIST").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(n => new PLCBlockName(n)).ToList();
        }

        public SZLData PLCGetSZL(short szlId, int index)
        {
            var sets = Request(string.Format("SZL {0} {1}", szlId, index)).Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(e => e.Split(':'))
                .Select(e => (SZLDataset)new xy14Dataset { Index = short.Parse(e[0]), Anzahl = int.Parse(e[1]) });
            return new SZLData { SZLDaten = sets.ToArray() };
        }

        public PLCState PLCGetState()
        {
            return Request("STATE") == "RUN" ? PLCState.Running : PLCState.Stopped;
        }

        public void PLCStart()
        {
            Request("START");
        }

        public void PLCStop()
        {
            Request("STOP");
        }

        public void PLCCompressMemory()
        {
            Request("COMPRESS");
        }

        // The whole block (header and body, the form MC7Converter reads).
        public byte[] PLCReadBlock(PLCBlockType blockType, int blockNumber)
        {
            return Convert.FromBase64String(Request("READ " + new PLCBlockName(blockType, blockNumber)));
        }

        // Writes a whole block; its header names the block.
        public void PLCWriteBlock(byte[] block)
        {
            Request("WRITE " + Convert.ToBase64String(block));
        }

        public byte[] PLCReadMarkers(int start, int count)
        {
            return Convert.FromBase64String(Request(string.Format("READDATA M {0} {1}", start, count)));
        }

        public void PLCWriteMarkers(int start, byte[] values)
        {
            Request(string.Format("WRITEDATA M {0} {1}", start, Convert.ToBase64String(values)));
        }

        // Writes into the current values of a data block, from its byte start on.
        public void PLCWriteDataBlockBytes(int dbNumber, int start, byte[] values)
        {
            Request(string.Format("WRITEDATA DB{0} {1} {2}", dbNumber, start, Convert.ToBase64String(values)));
        }
    }
}
