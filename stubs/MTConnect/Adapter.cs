// Stand-in for the adapter of the MTConnect adapter SDK (replacement written from the callers in
// 004_Rendatix: cAdapterControl). Called members only. Listens on 127.0.0.1 at Port, sends every
// connected agent the SHDR lines "timestamp|name|value" (all current values on connect, then the
// changed ones on SendChanged) and answers "* PING" with "* PONG <heartbeat ms>".
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace MTConnect
{
    public class Adapter
    {
        private const int Heartbeat = 10000;

        public int Port { get; set; }

        private readonly bool mVerbose;
        private readonly List<DataItem> mDataItems = new List<DataItem>();
        private readonly List<StreamWriter> mClients = new List<StreamWriter>();
        private TcpListener mListener;
        private string mBatchTime;

        public Adapter(int port, bool verbose)
        {
            Port = port;
            mVerbose = verbose;
        }

        public void AddDataItem(DataItem item)
        {
            lock (mDataItems) mDataItems.Add(item);
        }

        public void Start()
        {
            mListener = new TcpListener(IPAddress.Loopback, Port);
            mListener.Start();
            Thread accept = new Thread(AcceptClients);
            accept.IsBackground = true;
            accept.Start(mListener);
        }

        public void Stop()
        {
            if (mListener != null) mListener.Stop();
            mListener = null;
            lock (mClients)
            {
                foreach (StreamWriter client in mClients) client.BaseStream.Close();
                mClients.Clear();
            }
        }

        /// <summary>Starts a batch of value changes: SendChanged stamps them with this moment.</summary>
        public void Begin()
        {
            mBatchTime = Now();
        }

        /// <summary>Sends the items changed since the last send; a null timestamp takes Begin's time or now.</summary>
        public void SendChanged(string timestamp)
        {
            string time = timestamp ?? mBatchTime ?? Now();
            mBatchTime = null;
            StringBuilder lines = new StringBuilder();
            lock (mDataItems)
            {
                foreach (DataItem item in mDataItems)
                {
                    if (!item.Changed) continue;
                    item.Changed = false;
                    lines.Append(time).Append('|').Append(item).Append('\n');
                }
            }
            lock (mClients)
            {
                foreach (StreamWriter client in mClients.ToArray()) Send(client, lines.ToString());
            }
        }

        private static string Now()
        {
            return DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ss.fffZ");
        }

        private void Send(StreamWriter client, string text)
        {
            if (text.Length == 0) return;
            try
            {
                client.Write(text);
                client.Flush();
                if (mVerbose) Console.Write(text);
            }
            catch (Exception)
            {
                mClients.Remove(client);
            }
        }

        private void AcceptClients(object listener)
        {
            try
            {
                while (true)
                {
                    TcpClient tcp = ((TcpListener)listener).AcceptTcpClient();
                    Thread reader = new Thread(Serve);
                    reader.IsBackground = true;
                    reader.Start(tcp);
                }
            }
            catch (Exception)
            {
                // the listener was stopped
            }
        }

        private void Serve(object tcp)
        {
            NetworkStream stream = ((TcpClient)tcp).GetStream();
            StreamWriter client = new StreamWriter(stream, new UTF8Encoding(false));
            StringBuilder all = new StringBuilder();
            string time = Now();
            lock (mDataItems)
            {
                foreach (DataItem item in mDataItems) all.Append(time).Append('|').Append(item).Append('\n');
            }
            lock (mClients)
            {
                mClients.Add(client);
                Send(client, all.ToString());
            }
            try
            {
                StreamReader reader = new StreamReader(stream, Encoding.UTF8);
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    if (!line.StartsWith("* PING")) continue;
                    lock (mClients) Send(client, "* PONG " + Heartbeat + "\n");
                }
            }
            catch (Exception)
            {
                // connection closed
            }
            lock (mClients) mClients.Remove(client);
            ((TcpClient)tcp).Close();
        }
    }
}
