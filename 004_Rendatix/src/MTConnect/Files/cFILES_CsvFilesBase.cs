/*
 * Base class for the CSV-backed settings classes. It holds each file as an ArrayList of string[]
 * rows, where cell 0 is the row symbol and later cells are addressed by position.
 * Load_FileToArrayList and Save_FileFromArrayList move that list to and from a Shift_JIS file, and
 * the FiledValue methods read or change one cell by symbol and position. A row grows when a
 * position lies past its end, with null filling the gap.
 */
using System.Text;               // usingを追加
using System.Collections;        // 配列クラスを利用
using System.Collections.Specialized; // 連想配列
using System.IO;                 // ファイル参照クラスを利用
using System.Windows.Forms;      // ファイルダイアログクラスを利用
using Microsoft.VisualBasic;        // Visual Basicの互換ライブラリを利用
using System.IO.Ports;          // COMポートを利用
using Microsoft.VisualBasic.FileIO;

namespace Rendatix.MtConnect.Files
{
    /// <summary>
    ///     csv ファイル操作基本クラス
    /// </summary>
    public abstract class cFILES_CsvFilesBase
    {
        /// <summary>
        /// Parser of the current load, kept in a field so the catch block can close it.
        /// </summary>
        private TextFieldParser tfp ;

        /// <summary>
        ///     csvファイルを配列へロード 
        /// </summary>
        /// <param name="FileName">csv ファイル名</param>
        /// <param name="DestAryList">バッファとなる配列リスト</param>
        /// <returns>true:成功 false:失敗</returns> 
        protected bool Load_FileToArrayList(string FileName, ref ArrayList DestAryList)
        {
            bool sts = true;
            // A missing file returns false before the list is touched, so the caller keeps its
            // earlier rows.
            if (File.Exists(FileName) == false)
            {
                return false;
            }

            try
            {
                // TextFieldParser treats text in double quotes as one field by default, so a
                // quoted comma does not split a cell.
                tfp = new TextFieldParser(FileName, System.Text.Encoding.GetEncoding("shift_jis"));
                tfp.Delimiters = new string[] { "," };
                // The list is cleared only once the file has opened; if parsing fails later, it
                // keeps the rows read up to that point.
                DestAryList.Clear();

                while (!tfp.EndOfData)
                {
                    // データ取得
                    string[] OneLine = tfp.ReadFields();

                    DestAryList.Add(OneLine);
                }

                tfp.Close();
            }
            catch 
            {
                if (tfp != null) tfp.Close();
                sts = false;
            }

            return sts;
        }

        /// <summary>
        ///      配列からcsvファイルへセーブ 
        /// </summary>
        /// <param name="FileName">除法ファイル名</param>
        /// <param name="AryList">csvファイル配列</param>
        /// <param name="crlf">改行形式 true: \r\n false: \n</param>
        /// <param name="add">バッファ追加</param>
        /// <returns>true:成功 false失敗</returns> 
        protected bool Save_FileFromArrayList(string FileName, ref ArrayList AryList, bool crlf, bool add)
        {
            bool sts = true;
            FileStream fs = null;
            Encoding enc = Encoding.GetEncoding("shift_jis");
            string ret;

            if (crlf)
            {
                ret = "\r\n";
            }
            else
            {
                ret = "\n";
            }

            try
            {
                if (add == false)
                {
                    // add false creates or truncates the file; add true appends the rows after its
                    // current content.
                    fs = new FileStream(FileName, FileMode.Create);
                }
                else
                {
                    fs = new FileStream(FileName, FileMode.Append);
                }

                // Each row becomes its cells joined by commas, written as is without quoting,
                // followed by the chosen line ending; a null cell after the first writes as an
                // empty field, so ["A", null, "x"] becomes A,,x.
                foreach (string[] fields in AryList)
                {
                    bool first = true;
                    foreach (string cell in fields)
                    {
                        byte[] buf;

                        if (first == false)
                        {   // バッファにScbパラメターを書き込む
                            buf = enc.GetBytes("," + cell);
                            fs.Write(buf, 0, buf.Length);
                        }
                        else
                        {   // バッファにScbパラメターを書き込む
                            buf = enc.GetBytes(cell);
                            fs.Write(buf, 0, buf.Length);
                            first = false;
                        }
                    }
                    byte[] lastbuf = enc.GetBytes(ret);
                    fs.Write(lastbuf, 0, lastbuf.Length); // 改行記号出力
                }
            }
            catch 
            {
                sts = false;
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }

            return sts;
        }

        /// <summary>
        ///     即値でのセット。値が存在しないときは新規行で末端へ追加 
        /// </summary>
        /// <param name="symbol">検索シン文字</param>
        /// <param name="pos">置き換え位置</param>
        /// <param name="SrcAryList">読み込み配列</param>
        /// <param name="DstAryList">出力配列</param>
        /// <param name="val">置き換え値</param>
        public void SetFiledValue(string symbol, int pos, ref ArrayList SrcAryList, ref ArrayList DstAryList, string val)
        {
            // Looks first in DstAryList for the row with this symbol and changes it there. Only if
            // none exists does it copy the matching row from SrcAryList, set the cell, and append
            // the copy to DstAryList. If neither list has the symbol, nothing changes.
            bool find = false;
            int CellIdx = 0;
            string[] SrcLineArray, DstLineArray;

            foreach (string[] LineArray in DstAryList)
            {
                SrcLineArray = LineArray;
                if (symbol == SrcLineArray[0])
                {
                    find = true;
                    if (pos < SrcLineArray.Length)
                    {   // 和配列の長さ内の場合
                        // The row array is changed in place, so any other list holding the same
                        // array sees the new value.
                        SrcLineArray[pos] = val;
                        DstAryList[CellIdx] = SrcLineArray;
                        // Each branch breaks right after writing into the list being enumerated,
                        // so the foreach never steps on after the change.
                        break;
                    }
                    else
                    {   // 和配列の長さを超える場合
                        // A row too short for pos is copied into a longer array; for example
                        // ["A","1"] with pos 3 and val x becomes ["A","1",null,"x"].
                        DstLineArray = new string[pos + 1];
                        for (int i = 0; i < SrcLineArray.Length; i++)
                        {
                            DstLineArray[i] = SrcLineArray[i];
                        }
                        DstLineArray[pos] = val;
                        DstAryList[CellIdx] = DstLineArray;
                        break;
                    }
                }

                CellIdx++;
            }

            if (find == false)
            {
                CellIdx = 0;
                foreach (string[] LineArray in SrcAryList)
                {
                    SrcLineArray = LineArray;
                    if (symbol == SrcLineArray[0])
                    {
                        find = true;
                        if (pos < SrcLineArray.Length)
                        {
                            // The Src row is copied, not shared, so SrcAryList stays as it was.
                            DstLineArray = new string[SrcLineArray.Length];
                            for (int i = 0; i < SrcLineArray.Length; i++)
                            {
                                DstLineArray[i] = SrcLineArray[i];
                            }
                            DstLineArray[pos] = val;
                            DstAryList.Add(DstLineArray);
                            break;
                        }
                        else
                        {   // 和配列の長さを超える場合
                            DstLineArray = new string[pos + 1];
                            for (int i = 0; i < SrcLineArray.Length; i++)
                            {
                                DstLineArray[i] = SrcLineArray[i];
                            }
                            DstLineArray[pos] = val;
                            DstAryList.Add(DstLineArray);
                            break;

                        }
                    }

                    CellIdx++;
                }
            }
        }

       /// <summary>
       ///    配列内の指定された項目の内容を文字列で返す 
       /// </summary>
       /// <param name="symbol">位置判定文字 3Cで始まる4文字</param>
       /// <param name="pos">取得文字配列 EX.ST_C_SHAPE1、 ST_C_SHAPE(1)で配列数で指定せず</param>
       /// <param name="AryList">取得配列リスト0位置:シンボル 1以降1スタート</param>
       /// <param name="val">返却値の文字列</param>
       /// <returns>true:成功 false失敗</returns>
        public bool GetFiledValue(string symbol, int pos, ref ArrayList AryList, ref string val)
        {
            // Only the first row with a matching symbol is checked; if pos lies past its end the
            // result is false and val is left unchanged. With row ["E01","a"], pos 1 gives a and
            // pos 2 gives false.
            bool fine = false;

            foreach (string[] LineArray in AryList)
            {
                if (symbol == LineArray[0])
                {
                    if (pos < LineArray.Length)
                    {
                        val = LineArray[pos];
                        fine = true;
                        break;
                    }
                    else
                    {
                        fine = false;
                        break;
                    }
                }
            }

            return fine;
        }

        public void AddFiledValue(string symbol, int pos, ref ArrayList DstAryList, string val)
        {
            // Does the same in-place or grown update as the first half of SetFiledValue, but
            // builds a missing row from nothing: symbol E01, pos 3 and val v append ["E01", null,
            // null, "v"].
            bool find = false;
            int CellIdx = 0;
            string[] SrcLineArray, DstLineArray;

            foreach (string[] LineArray in DstAryList)
            {
                SrcLineArray = LineArray;
                if (symbol == SrcLineArray[0])
                {
                    find = true;
                    if (pos < SrcLineArray.Length)
                    {   // 和配列の長さ内の場合
                        SrcLineArray[pos] = val;
                        DstAryList[CellIdx] = SrcLineArray;
                        break;
                    }
                    else
                    {   // 和配列の長さを超える場合
                        DstLineArray = new string[pos + 1];
                        for (int i = 0; i < SrcLineArray.Length; i++)
                        {
                            DstLineArray[i] = SrcLineArray[i];
                        }
                        DstLineArray[pos] = val;
                        DstAryList[CellIdx] = DstLineArray;
                        break;
                    }
                }

                CellIdx++;
            }

            if (find == false)
            { // 新規
                DstLineArray = new string[pos + 1];
                DstLineArray[0] = symbol;
                DstLineArray[pos] = val;
                DstAryList.Add(DstLineArray);
            }

        }
    }
}
