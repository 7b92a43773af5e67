/*
 * Holds the system, NC device and item selection settings, with defaults from the constructors,
 * and loads or saves them as XML through the base class. The NC devices are kept as cNcInfo
 * objects in an ArrayList. The bool arrays mark which macros, M relays and D registers are chosen
 * for output. The copy helpers move NC entries between Items and a caller's list.
 */
using System;
using Rendatix.MtConnect.Common;

namespace Rendatix.MtConnect.Files
{
    public class cFILES_Settings : cFILES_XmlFilesBase
    {
        public class cSystem
        {
            public bool AgentEnable;
            public int AgentStartIpPortNum;
            public eCMN_AgentMode AgentMode;
            public int AdapterStartIpPortNum;
            public int NcSamplingMinInterval;
            public eCMN_Unit Unit;

            public cSystem()
            {
                AgentEnable = true;
                AgentMode = eCMN_AgentMode.TYPE1;
                AgentStartIpPortNum = 5000;
                AdapterStartIpPortNum = 7878;
                NcSamplingMinInterval = 1000;
                Unit = eCMN_Unit.METRIC;
            }

            /// <summary>
            /// Copies every field, giving an independent cSystem whose later edits do not affect
            /// src.
            /// </summary>
            public cSystem(cSystem src)
            {
                AgentEnable = src.AgentEnable;
                AgentMode = src.AgentMode;
                AgentStartIpPortNum = src.AgentStartIpPortNum;
                AdapterStartIpPortNum = src.AdapterStartIpPortNum;
                NcSamplingMinInterval = src.NcSamplingMinInterval;
                Unit = src.Unit;
            }
        }

        public class cNcInfo
        {
            public string Id;
            public bool Enable;
            public string NameOrIpAddress;
            public int IpPortNum;
            public eCMN_CncSeries CncSeries;
            public int MacroDbNum;

            public cNcInfo()
            {
                Id = string.Empty;
                Enable = true;
                NameOrIpAddress = string.Empty;
                IpPortNum = 10000;
                CncSeries = eCMN_CncSeries.C00;
                MacroDbNum = 1;
            }

            /// <summary>
            /// Field-by-field copy; the strings are shared, which cannot matter because strings are
            /// immutable.
            /// </summary>
            public cNcInfo(cNcInfo src)
            {
                Id = src.Id;
                Enable = src.Enable;
                NameOrIpAddress = src.NameOrIpAddress;
                IpPortNum = src.IpPortNum;
                CncSeries = src.CncSeries;
                MacroDbNum = src.MacroDbNum;
            }
        }

        public class cItems
        {
            /// <summary>
            /// Tells XmlSerializer that the untyped ArrayList holds cNcInfo elements; without it
            /// those entries cannot be serialized.
            /// </summary>
            [System.Xml.Serialization.XmlArrayItem(Type = typeof(cNcInfo))]
            public System.Collections.ArrayList NcInfoArrayList;
            public cSystem System;
            public bool[] MacroList;
            public bool[] Plc_MRelayList;
            public bool[] Plc_DRegisterList;

            public cItems()
            {
                NcInfoArrayList = new System.Collections.ArrayList();
                System = new cSystem();
                // Index i of MacroList stands for macro 500+i, so 500 flags cover macros 500 to
                // 999. The M and D sizes fix how many relay and register flags exist.
                MacroList = new bool[500];
                Plc_MRelayList = new bool[8192];
                Plc_DRegisterList = new bool[2048];
            }
        }

        public cItems Items;

        public cFILES_Settings()
        {
            Items = new cItems();
        }

        public override bool Load(string FileName)
        {
            bool Ans = true;
            try
            {
                // Items is replaced only after a successful read, and the bool array lengths then
                // come from the file rather than from these defaults.
                Items = (cItems)Load_XML_File(FileName, Items);
            }
            catch
            {
                Ans = false;
            }
            return Ans;
        }

        public override bool Save(string FileName)
        {
            bool Ans = true;
            try
            {
                Save_XML_File(FileName, Items);
            }
            catch
            {
                Ans = false;
            }
            return Ans;
        }

        /// <summary>
        /// Adds the same cNcInfo objects rather than copies, so edits made through destArray change
        /// the settings too. destArray is emptied first.
        /// </summary>
        public void CopyToNcInfoArrayList(ref System.Collections.ArrayList destArray)
        {
            destArray.Clear();
            foreach (cNcInfo ni in Items.NcInfoArrayList)
            {
                destArray.Add(ni);
            }
        }

        /// <summary>
        /// Replaces the NC list with the objects from srcArray. An element that is not a cNcInfo
        /// makes the foreach cast throw partway through, after the list has already been cleared.
        /// </summary>
        public void CopyFromNcInfoArrayList(ref System.Collections.ArrayList srcArray)
        {
            Items.NcInfoArrayList.Clear();
            foreach (cNcInfo ni in srcArray)
            {
                Items.NcInfoArrayList.Add(ni);
            }
        }

        public void CopyToBoolArrayList(ref System.Collections.ArrayList destArray)
        {
            destArray.Clear();
            foreach (bool flg in Items.NcInfoArrayList)
            {
                destArray.Add(flg);
            }
        }

    }
}
