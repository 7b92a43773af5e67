/*
 * Reads and writes comma-separated Shift_JIS files as lists of string-array rows, where the first
 * field of each row is its key symbol. Load fills a list with one array per line, and Save writes
 * each array back joined by commas. The field helpers find a row by symbol and read or replace the
 * value at a position, growing the row when the position lies past its end. SetFiledValue keeps
 * edits in a separate destination list and seeds a missing row there from a source list, while
 * AddFiledValue edits rows in place and creates missing ones.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;

using System.Collections;
using Microsoft.VisualBasic.FileIO;


namespace Rendatix.FILES
{
    public abstract class cFILES_CsvFilesBase
    {
        private TextFieldParser tfp = null;
 
        protected Boolean Load_FileToArrayList(String FileName, ref ArrayList DestAryList)
        {
            Boolean ret = true;

            // A missing file returns false without touching DestAryList, so the caller's previous
            // rows stay.
            if(File.Exists(FileName)==false)return false;

            try
            {
                // The parser is kept in a field; it is closed after an exception as well.
                tfp = new TextFieldParser(FileName, System.Text.Encoding.GetEncoding("shift_jis"));
                // TextFieldParser also handles quoted fields, so a quoted value that contains a
                // comma stays one field.
                tfp.Delimiters = new string[] { "," };
                // The list is cleared only after the parser has opened. A file that cannot be
                // opened leaves it unchanged, and a read error partway through leaves the rows
                // read so far.
                DestAryList.Clear();
                while (!tfp.EndOfData)
                {
                    // Each row keeps its own field count, so later lookups must check pos against
                    // that row's length.
                    string[] Ary = tfp.ReadFields();
                    DestAryList.Add(Ary);
                }
                tfp.Close();
            }
            catch
            {
                if (tfp != null) tfp.Close();
                ret = false;
            }
            return ret;
        }

        protected Boolean Save_FileFromArrayList(String FileName, ref ArrayList AryList, Boolean crlf, Boolean add)
        {
            Boolean ret = true;

            FileStream fs = null;
            Encoding enc = System.Text.Encoding.GetEncoding("shift_jis");

            String crlfcode;

            // crlf selects the \r\n line ending; otherwise a bare \n is written.
            if (crlf == true)
            {
                crlfcode = "\r\n";
            }
            else
            {
                crlfcode = "\n";
            }
            try
            {
                // Create truncates an existing file. Append adds rows after the current end and
                // creates the file if it is absent.
                if (add == false)
                {
                    fs = new FileStream(FileName, FileMode.Create);
                }
                else
                {
                    fs = new FileStream(FileName, FileMode.Append);
                }

                Byte[] data;
                Boolean IsFirst;

                // Each row is written as its fields joined by commas and followed by crlfcode. For
                // example, {"C001","1.5"} becomes C001,1.5 and then a line ending.
                foreach (String[] Ary in AryList)
                {
                    IsFirst = true;
                    foreach (String FieldData in Ary)
                    {
                        // A comma goes before every field except the first.
                        if (IsFirst == false)
                        {
                            data = enc.GetBytes("," + FieldData);
                            fs.Write(data, 0, data.Length);
                        }
                        else
                        {
                            data = enc.GetBytes(FieldData);
                            fs.Write(data, 0, data.Length);
                            IsFirst = false;
                        }
                    }
                    data = enc.GetBytes(crlfcode);
                    fs.Write(data, 0, data.Length);
                }
            }
            catch
            {
                // Any error, including an element that is not a String[], returns false. Bytes
                // already written stay in the file.
                ret = false;
            }
            finally
            {
                // finally closes the stream on both success and failure.
                if (fs != null) fs.Close();
            }

            return ret;
        }

        /// <summary>
        /// Sets field pos of the row keyed by symbol in DstAryList by replacing that row with a new
        /// array. If no row there matches, the matching row from SrcAryList is copied, changed and
        /// appended. When pos lies past the row's end, the new array has pos+1 entries and the gap
        /// is left null; for example, {"C001","1"} set at pos 3 becomes {"C001","1",null,val}.
        /// Nothing changes when neither list has the symbol.
        /// </summary>
        public void SetFiledValue(String symbol, Int32 pos, ref ArrayList SrcAryList, ref ArrayList DstAryList, String val)
        {
            Boolean ret = false;

            Int32 Index = 0;
            String[] Ary;

            foreach (String[] isAry in DstAryList)
            {
                Ary = isAry;
                // Only the first field is compared, using ordinal string equality, and the first
                // matching row wins.
                if (symbol == Ary[0])
                {
                    ret = true;
                    if (pos < Ary.Length)
                    {
                        Ary = (String[])Ary.Clone();
                        Ary[pos] = val;
                        // A copy of the row is changed, so any other list holding the same array
                        // reference, such as the source after CopyAll, keeps the loaded values.
                        DstAryList[Index] = Ary;
                        break;
                    }
                    else
                    {
                        String[] AryAdd = new String[pos + 1];
                        for (int i = 0; i < Ary.Length; i++)
                        {
                            AryAdd[i] = Ary[i];
                        }
                        AryAdd[pos] = val;
                        DstAryList[Index] = AryAdd;
                        break;
                    }
                }
                Index++;
            }
            // Reached only when DstAryList has no row for symbol.
            if (ret == false)
            {
                Index = 0;
                foreach (String[] isAry in SrcAryList)
                {
                    Ary = isAry;
                    if (symbol == Ary[0])
                    {
                        ret = true;
                        if (pos < Ary.Length)
                        {
                            // A fresh array is built here too, so the source row itself is left
                            // unchanged.
                            String[] AryAdd = new String[Ary.Length];
                            for (int i = 0; i < Ary.Length; i++)
                            {
                                AryAdd[i] = Ary[i];
                            }
                            AryAdd[pos] = val;
                            DstAryList.Add(AryAdd);
                            break;
                        }
                        else
                        {
                            String[] AryAdd = new String[pos + 1];
                            for (int i = 0; i < Ary.Length; i++)
                            {
                                AryAdd[i] = Ary[i];
                            }
                            AryAdd[pos] = val;
                            DstAryList.Add(AryAdd);
                            break;
                        }
                    }
                    Index++;
                }
            }
        }

        /// <summary>
        /// Returns true and sets val only when the first row whose first field equals symbol has a
        /// field at pos. A missing symbol or a row that is too short returns false and leaves val
        /// unchanged.
        /// </summary>
        public Boolean GetFiledValue(String symbol, Int32 pos, ref ArrayList AryList, ref String val)
        {
            Boolean ret = false;

            foreach (String[] isAry in AryList)
            {
                if (symbol == isAry[0])
                {
                    if (pos < isAry.Length)
                    {
                        val = isAry[pos];
                        ret = true;
                        break;
                    }
                    else
                    {
                        ret = false;
                        break;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Unlike SetFiledValue, this changes the matching row's array in place, so any other list
        /// that shares that array sees the change. A missing symbol appends a new row of pos+1
        /// fields, with the symbol at 0 and val at pos; for example, symbol "A01" at pos 2 gives
        /// {"A01",null,val}.
        /// </summary>
        public void AddFiledValue(String symbol, Int32 pos, ref ArrayList DstAryList, String val)
        {
            Boolean ret = false;

            Int32 Index = 0;
            foreach (String[] isAry in DstAryList)
            {
                if (symbol == isAry[0])
                {
                    ret = true;
                    if (pos < isAry.Length)
                    {
                        isAry[pos] = val;
                        DstAryList[Index] = isAry;
                        break;
                    }
                    else
                    {
                        String[] AryAdd = new String[pos + 1];
                        for (int i = 0; i < isAry.Length; i++)
                        {
                            AryAdd[i] = isAry[i];
                        }
                        AryAdd[pos] = val;
                        DstAryList[Index] = AryAdd;
                        break;
                    }
                }
                Index++;
            }
            if (ret == false)
            {
                String[] Ary = new String[pos + 1];
                Ary[0] = symbol;
                Ary[pos] = val;
                DstAryList.Add(Ary);
            }
        }
    }
}
