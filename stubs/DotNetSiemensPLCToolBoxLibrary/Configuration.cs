// Stand-in for the connection settings of the PLC communication library (DotNetSiemensPLCToolBoxLibrary).
// Written from the callers in this repository only (the settings controls bind these properties).
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace DotNetSiemensPLCToolBoxLibrary.Communication
{
    public enum LibNodaveConnectionTypes
    {
        MPI_über_Serial_Adapter,
        ISO_over_TCP
    }

    public enum LibNodaveConnectionBusSpeed
    {
        Speed9k, Speed19k, Speed187k, Speed500k, Speed1500k, Speed45k, Speed93k
    }

    public enum LibNodaveConnectionBusParity
    {
        None, Odd, Even
    }

    public class PLCConnectionConfiguration : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        private string _connectionName = "";
        private LibNodaveConnectionTypes _connectionType = LibNodaveConnectionTypes.ISO_over_TCP;
        private string _cpuIP = "";
        private int _port = 102;
        private int _cpuRack;
        private int _cpuSlot = 2;
        private int _cpuMpi = 2;
        private int _lokalMpi;
        private string _comPort = "COM1";
        private LibNodaveConnectionBusSpeed _busSpeed = LibNodaveConnectionBusSpeed.Speed187k;
        private LibNodaveConnectionBusParity _comPortParity = LibNodaveConnectionBusParity.Odd;
        private TimeSpan _timeout = TimeSpan.FromSeconds(5);
        private TimeSpan _timeoutIPConnect = TimeSpan.FromSeconds(5);

        public string ConnectionName { get { return _connectionName; } set { Set(ref _connectionName, value); } }
        public LibNodaveConnectionTypes ConnectionType { get { return _connectionType; } set { Set(ref _connectionType, value); } }
        public string CpuIP { get { return _cpuIP; } set { Set(ref _cpuIP, value); } }
        public int Port { get { return _port; } set { Set(ref _port, value); } }
        public int CpuRack { get { return _cpuRack; } set { Set(ref _cpuRack, value); } }
        public int CpuSlot { get { return _cpuSlot; } set { Set(ref _cpuSlot, value); } }
        public int CpuMpi { get { return _cpuMpi; } set { Set(ref _cpuMpi, value); } }
        public int LokalMpi { get { return _lokalMpi; } set { Set(ref _lokalMpi, value); } }
        public string ComPort { get { return _comPort; } set { Set(ref _comPort, value); } }
        public LibNodaveConnectionBusSpeed BusSpeed { get { return _busSpeed; } set { Set(ref _busSpeed, value); } }
        public LibNodaveConnectionBusParity ComPortParity { get { return _comPortParity; } set { Set(ref _comPortParity, value); } }
        // Time allowed for one answer of the PLC.
        public TimeSpan Timeout { get { return _timeout; } set { Set(ref _timeout, value); } }
        // Time allowed to open the TCP connection.
        public TimeSpan TimeoutIPConnect { get { return _timeoutIPConnect; } set { Set(ref _timeoutIPConnect, value); } }

        private void Set<T>(ref T field, T value, [CallerMemberName] string name = null)
        {
            if (Equals(field, value)) return;
            field = value;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }

        public override string ToString()
        {
            string target = ConnectionType == LibNodaveConnectionTypes.ISO_over_TCP
                ? CpuIP + ":" + Port
                : ComPort + " MPI " + CpuMpi;
            return string.Format("{0} ({1} {2}, rack {3}, slot {4})", ConnectionName, ConnectionType, target, CpuRack, CpuSlot);
        }
    }
}

namespace DotNetSiemensPLCToolBoxLibrary.Communication.LibNoDave
{
    public static class libnodave
    {
        // Sets the level of the library's debug output; this stand-in writes none.
        public static void daveSetDebug(int level)
        {
        }
    }
}

namespace DotNetSiemensPLCToolBoxLibrary.Communication.S7_xxx
{
    // One entry of a system status list (SZL).
    public class SZLDataset
    {
    }

    // An entry of SZL 0x14 (the CPU's memory areas): Index names the area (8 = markers),
    // Anzahl its size.
    public class xy14Dataset : SZLDataset
    {
        public short Index { get; set; }
        public int Anzahl { get; set; }
    }

    public class SZLData
    {
        public SZLDataset[] SZLDaten { get; set; }
    }
}
