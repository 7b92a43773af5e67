/*
 * Reads a binary PLC dump into a fixed 5120-byte buffer and splits it into 16-bit M words followed
 * by 16-bit D registers. Load copies the file bytes into Buffer in file order, four at a time.
 * GetPlcData then reads little-endian byte pairs from that buffer, so Load must succeed first.
 * Bytes beyond the last group a short file writes keep their earlier contents.
 */
using System;
using System.IO;

namespace Rendatix.MtConnect.Files
{
    public class cFILES_Plcdat
    {
        protected int FileSize;
        protected byte[] Buffer;
        public bool Load(string FileName)
        {
            FileStream fs = null;
            BinaryReader r = null;
            try
            {
                // FileShare.ReadWrite lets the dump be read even while another process holds it
                // open for writing.
                fs = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                FileSize = (int)fs.Length;

                // 5120 is a multiple of four, so a file no longer than the buffer rounds up to at
                // most 5120 bytes of writes below.
                if (FileSize > Buffer.Length)
                {
                    return false;
                }

                int DataSize = FileSize;
                int SizeOf32bit = (FileSize + 3) / 4;   //ファイルの長さから、４バイト単位で分割出来る数
                int ModSizeOf32bit = FileSize % 4;   //４バイト単位で分割出来た後に残ったあまりのバイト数

                r = new BinaryReader(fs);
                for (int i = 0, j = 0; j < SizeOf32bit; j++)
                {
                    UInt32 data;
                    // The last group reads only the bytes that remain. A 10-byte file makes three
                    // groups; the last reads two bytes and writes its two unused high bytes as
                    // zero.
                    if (j == (SizeOf32bit - 1))
                    {
                        switch (ModSizeOf32bit)
                        {
                            case 0:
                                data = r.ReadUInt32();
                                break;
                            case 1:
                                data = r.ReadByte();
                                break;
                            case 2:
                                data = r.ReadByte();
                                data += (UInt32)(r.ReadByte() << 8);
                                break;
                            case 3:
                                data = r.ReadByte();
                                data += (UInt32)(r.ReadByte() << 8);
                                data += (UInt32)(r.ReadByte() << 16);
                                break;
                            default:
                                data = r.ReadUInt32();
                                break;
                        }
                    }
                    else
                    {
                        data = r.ReadUInt32();
                    }
                    // BinaryReader reads little-endian, so shifting the value back out byte by
                    // byte restores the file's own byte order in Buffer.
                    Buffer[i++] = (byte)(data);
                    Buffer[i++] = (byte)(data >> 8);
                    Buffer[i++] = (byte)(data >> 16);
                    Buffer[i++] = (byte)(data >> 24);
                }
            }
            catch
            {
                return false;
            }
            finally
            {
                try
                {
                    if (r != null)
                    {
                        r.Close();
                    }
                    if (fs != null)
                    {
                        fs.Close();
                    }
                }
                catch
                { }
            }
            return true;
        }
        public bool GetPlcData(ref ushort[] Plc_M, ref short[] Plc_D)
        {
            int m_cnt = Plc_M.Length;
            // D registers start right after the M words, at byte Plc_M.Length*2. With 512 M words
            // that is byte 1024, and 2048 D registers then fill bytes 1024 to 5119.
            int d_cnt = Plc_M.Length * 2;
            int m_lnt = Plc_D.Length;
            for (int i = 0; i < m_cnt; i++)
            {
                Plc_M[i] = (ushort)(Buffer[i * 2] + (Buffer[(i * 2) + 1] << 8));
            }
            for (int i = 0; i < m_lnt; i++)
            {
                // Bytes FF FF give 65535, which the cast to short wraps to -1 in the default
                // unchecked context.
                Plc_D[i] = (short)(Buffer[d_cnt + i * 2] + (Buffer[d_cnt + (i * 2) + 1] << 8));
            }
            return true;
        }

        public cFILES_Plcdat()
        {
            Buffer = new byte[5120];    // M:8192/8 + D:2048*2 = 5120
        }
    }
}
