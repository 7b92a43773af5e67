// Stand-in for the MC7 decompiler of the PLC communication library (DotNetSiemensPLCToolBoxLibrary).
// It reads the block byte form that this stub and the PLC stand-in (stubs/PlcSim) use:
//   byte 0      0x70
//   byte 1      block type (PLCBlockType value)
//   bytes 2-3   block number, big-endian
//   bytes 4-5   body length, big-endian
//   body of a DB:  bytes 0-1 interface length L; the interface: per row [type (S7DataRowType value)]
//                  [name length][name][start value]; then the current values of all rows in order
//   body of OB, FC, FB: statements, each [opcode][operand], see Ops below
//   body of other blocks (SDB): opaque
// Values are big-endian; BOOL, BYTE and CHAR take one byte, WORD and INT two, DWORD, DINT, REAL four.
using System;
using System.IO;
using System.Text;
using DotNetSiemensPLCToolBoxLibrary.DataTypes;
using DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5;

namespace DotNetSiemensPLCToolBoxLibrary.PLCs.S7_xxx.MC7
{
    public static class MC7Converter
    {
        public const int HeaderSize = 6;

        // opcode -> mnemonic and operand kind: b = bit [area][byte hi][byte lo][bit],
        // m = memory [area][size B/W/D][byte hi][byte lo], k = constant int16, c = block [type][nr hi][nr lo], - = none
        private static readonly string[] Ops =
        {
            "01U b", "02UN b", "03O b", "04ON b", "05= b", "06S b", "07R b",
            "10L m", "11T m", "12L k", "20+I -", "21-I -", "22*I -", "23/I -",
            "30CALL c", "31AUF c", "3FBE -"
        };

        public static S7Block GetAWLBlock(byte[] mc7, int mnemonic)
        {
            if (mc7 == null || mc7.Length < HeaderSize || mc7[0] != 0x70)
                throw new InvalidDataException("Not a block: the header is missing");
            var type = (PLCBlockType)mc7[1];
            int number = Word(mc7, 2);
            int length = Word(mc7, 4);
            if (HeaderSize + length != mc7.Length)
                throw new InvalidDataException(string.Format("Block length {0} does not match the header ({1})", mc7.Length - HeaderSize, length));

            switch (type)
            {
                case PLCBlockType.DB:
                    return ReadDataBlock(mc7, number);
                case PLCBlockType.OB:
                case PLCBlockType.FC:
                case PLCBlockType.FB:
                    return ReadCodeBlock(mc7, type, number);
                default:
                    return new S7Block { BlockType = type, BlockNumber = number, Length = mc7.Length };
            }
        }

        private static S7DataBlock ReadDataBlock(byte[] b, int number)
        {
            int pos = HeaderSize + 2;
            int interfaceEnd = pos + Word(b, HeaderSize);
            int dataPos = interfaceEnd;
            var root = new S7DataRow { Name = "STRUCT", DataType = S7DataRowType.STRUCT };
            while (pos < interfaceEnd)
            {
                var type = (S7DataRowType)b[pos];
                int nameLength = b[pos + 1];
                var row = new S7DataRow
                {
                    DataType = type,
                    Name = Encoding.ASCII.GetString(b, pos + 2, nameLength),
                    ByteAddress = dataPos - interfaceEnd
                };
                pos += 2 + nameLength;
                row.StartValue = Value(b, pos, type);
                row.Value = Value(b, dataPos, type);
                pos += S7DataRow.SizeOf(type);
                dataPos += S7DataRow.SizeOf(type);
                root.Children.Add(row);
            }
            if (dataPos != b.Length)
                throw new InvalidDataException("The data of DB" + number + " does not match its interface");
            var data = new byte[b.Length - interfaceEnd];
            Array.Copy(b, interfaceEnd, data, 0, data.Length);
            return new S7DataBlock { BlockType = PLCBlockType.DB, BlockNumber = number, Length = b.Length, Structure = root, CurrentData = data };
        }

        private static object Value(byte[] b, int pos, S7DataRowType type)
        {
            if (pos + S7DataRow.SizeOf(type) > b.Length) throw new InvalidDataException("Data block too short");
            switch (type)
            {
                case S7DataRowType.BOOL: return b[pos] != 0;
                case S7DataRowType.BYTE: return "B#16#" + b[pos].ToString("X2");
                case S7DataRowType.CHAR: return "'" + (char)b[pos] + "'";
                case S7DataRowType.WORD: return "W#16#" + Word(b, pos).ToString("X4");
                case S7DataRowType.INT: return (short)Word(b, pos);
                case S7DataRowType.DWORD: return "DW#16#" + DWord(b, pos).ToString("X8");
                case S7DataRowType.DINT: return DWord(b, pos);
                default: return BitConverter.ToSingle(BitConverter.GetBytes(DWord(b, pos)), 0);
            }
        }

        private static S7FunctionBlock ReadCodeBlock(byte[] b, PLCBlockType type, int number)
        {
            var block = new S7FunctionBlock { BlockType = type, BlockNumber = number, Length = b.Length };
            int pos = HeaderSize;
            while (pos < b.Length)
            {
                string op = Array.Find(Ops, o => Convert.ToByte(o.Substring(0, 2), 16) == b[pos]);
                if (op == null) throw new InvalidDataException(string.Format("Unknown opcode {0:X2} at byte {1}", b[pos], pos - HeaderSize));
                string mnemonic = op.Substring(2, op.IndexOf(' ') - 2);
                char kind = op[op.Length - 1];
                int size = kind == 'b' || kind == 'm' ? 4 : kind == 'k' ? 2 : kind == 'c' ? 3 : 0;
                if (pos + 1 + size > b.Length) throw new InvalidDataException("Statement cut off at the end of the block");
                int p = pos + 1;
                string operand = "";
                switch (kind)
                {
                    case 'b': operand = (b[p] == 'D' ? "DBX" : Area(b[p])) + " " + Word(b, p + 1) + "." + b[p + 3]; break;
                    case 'm': operand = Area(b[p]) + (char)b[p + 1] + " " + Word(b, p + 2); break;
                    case 'k': operand = ((short)Word(b, p)).ToString(); break;
                    case 'c': operand = ((PLCBlockType)b[p]) + " " + Word(b, p + 1); break;
                }
                block.AWLCode.Add((mnemonic.PadRight(6) + operand).TrimEnd() + ";");
                pos = p + size;
            }
            return block;
        }

        private static string Area(byte area)
        {
            return area == 'D' ? "DB" : ((char)area).ToString();
        }

        private static int Word(byte[] b, int pos)
        {
            return (b[pos] << 8) | b[pos + 1];
        }

        private static int DWord(byte[] b, int pos)
        {
            return (b[pos] << 24) | (b[pos + 1] << 16) | (b[pos + 2] << 8) | b[pos + 3];
        }
    }
}
