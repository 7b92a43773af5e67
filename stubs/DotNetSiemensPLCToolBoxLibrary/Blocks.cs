// Stand-in for the block classes of the PLC communication library (DotNetSiemensPLCToolBoxLibrary):
// the rows of a data block and the decoded blocks MC7Converter returns. Written from the callers
// in this repository only.
using System.Collections.Generic;
using System.Text;
using DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5;

namespace DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks
{
    public interface IDataRow
    {
        string Name { get; }
        S7DataRowType DataType { get; }
        List<IDataRow> Children { get; }
    }

    public abstract class DataBlockRow : IDataRow
    {
        public string Name { get; set; }
        public S7DataRowType DataType { get; set; }
        public List<IDataRow> Children { get; } = new List<IDataRow>();
        public string DataTypeAsString { get { return DataType.ToString(); } }
    }

    public abstract class TiaAndSTep7DataBlockRow : DataBlockRow
    {
        public object Value { get; set; }
        public object StartValue { get; set; }
        // Byte offset of the row in the data block; -1 for the structure that holds the rows.
        public int ByteAddress { get; set; } = -1;

        public string BlockAddressInDbFormat
        {
            get
            {
                if (ByteAddress < 0) return "";
                switch (S7DataRow.SizeOf(DataType))
                {
                    case 2: return "DBW" + ByteAddress;
                    case 4: return "DBD" + ByteAddress;
                    default: return DataType == S7DataRowType.BOOL ? "DBX" + ByteAddress + ".0" : "DBB" + ByteAddress;
                }
            }
        }
    }
}

namespace DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5
{
    // The values 1 to 8 are the type bytes of a data block's rows (see MC7Converter).
    public enum S7DataRowType
    {
        BOOL = 1, BYTE = 2, CHAR = 3, WORD = 4, INT = 5, DWORD = 6, DINT = 7, REAL = 8,
        TIME, TIME_OF_DAY, DATE, DATE_AND_TIME, S5TIME, TIMER, STRING,
        STRUCT, UDT, FB, SFB, ANY, POINTER, BLOCK_DB
    }

    public class S7DataRow : TiaAndSTep7DataBlockRow
    {
        public static int SizeOf(S7DataRowType type)
        {
            switch (type)
            {
                case S7DataRowType.BOOL: case S7DataRowType.BYTE: case S7DataRowType.CHAR: return 1;
                case S7DataRowType.WORD: case S7DataRowType.INT: return 2;
                case S7DataRowType.DWORD: case S7DataRowType.DINT: case S7DataRowType.REAL: return 4;
                default: throw new System.IO.InvalidDataException("Unknown data type " + type);
            }
        }

        public override string ToString()
        {
            return Name + " : " + DataType;
        }
    }

    // A decoded block: its header and raw bytes. ToString gives its AWL source.
    public class S7Block
    {
        public PLCBlockType BlockType { get; set; }
        public int BlockNumber { get; set; }
        public string BlockName { get { return new PLCBlockName(BlockType, BlockNumber).ToString(); } }
        public int Length { get; set; }

        public override string ToString()
        {
            return BlockName + ": " + Length + " bytes";
        }
    }

    public class S7DataBlock : S7Block
    {
        public S7DataRow Structure { get; set; }
        // The current values, the part of the block a data write changes.
        public byte[] CurrentData { get; set; }

        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.AppendLine("DATA_BLOCK " + BlockType + " " + BlockNumber);
            sb.AppendLine("STRUCT");
            foreach (S7DataRow r in Structure.Children)
                sb.AppendLine("  " + r.Name + " : " + r.DataType + " := " + r.StartValue + ";");
            sb.AppendLine("END_STRUCT;");
            sb.AppendLine("BEGIN");
            foreach (S7DataRow r in Structure.Children)
                sb.AppendLine("  " + r.Name + " := " + r.Value + ";");
            sb.AppendLine("END_DATA_BLOCK");
            return sb.ToString();
        }
    }

    // A code block (OB, FC, FB) with its statements in AWL.
    public class S7FunctionBlock : S7Block
    {
        public List<string> AWLCode { get; } = new List<string>();

        public override string ToString()
        {
            string kind = BlockType == PLCBlockType.OB ? "ORGANIZATION_BLOCK" : BlockType == PLCBlockType.FB ? "FUNCTION_BLOCK" : "FUNCTION";
            var sb = new StringBuilder();
            sb.AppendLine(kind + " " + BlockType + " " + BlockNumber);
            sb.AppendLine("BEGIN");
            foreach (var line in AWLCode) sb.AppendLine("      " + line);
            sb.AppendLine("END_" + kind);
            return sb.ToString();
        }
    }
}
