// Stand-in for the data types of the PLC communication library (DotNetSiemensPLCToolBoxLibrary):
// block types and names, the PLC run state. Written from the callers in this repository only.
using System;
using System.Text.RegularExpressions;

namespace DotNetSiemensPLCToolBoxLibrary.DataTypes
{
    // The value is also the type byte of a block's header (see MC7Converter).
    public enum PLCBlockType
    {
        OB = 1,
        DB = 2,
        SDB = 3,
        FC = 4,
        SFC = 5,
        FB = 6,
        SFB = 7
    }

    public enum PLCState
    {
        Stopped,
        Running
    }

    // A block name such as "FC1", "db 5" or "SDB0".
    public class PLCBlockName
    {
        public PLCBlockType BlockType { get; private set; }
        public int BlockNumber { get; private set; }

        public PLCBlockName(PLCBlockType blockType, int blockNumber)
        {
            BlockType = blockType;
            BlockNumber = blockNumber;
        }

        public PLCBlockName(string name)
        {
            var m = Regex.Match(name ?? "", @"^\s*([A-Za-z]+)\s*(\d+)\s*$");
            PLCBlockType type;
            if (!m.Success || !Enum.TryParse(m.Groups[1].Value, true, out type) || !Enum.IsDefined(typeof(PLCBlockType), type))
                throw new ArgumentException(string.Format("'{0}' is no block name (e.g. FC1, DB5, OB1)", name), "name");
            BlockType = type;
            BlockNumber = int.Parse(m.Groups[2].Value);
        }

        public override string ToString()
        {
            return BlockType.ToString() + BlockNumber;
        }
    }
}
