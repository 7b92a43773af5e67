/*
 * Loads an alarm definition CSV into a lookup from alarm key to message text and formats alarm
 * numbers for display. Load reads the rows through the base class and rebuilds AlarmHash from cell
 * 0 and cell 1 of each row. GetAlarmMsg then turns a numeric alarm string into a lettered key and
 * looks up its message.
 */
using System;
using System.IO;       // usingを追加
using System.Text;     // usingを追加
using System.Collections;
using System.Windows.Forms ;

namespace Rendatix.MtConnect.Files
{
    /// <summary>
    ///     アラーム定義のファイル操作クラス
    /// </summary>
    public class cFILES_AlarmDef : cFILES_CsvFilesBase
    {
        private ArrayList LoadArrayList;
        Hashtable AlarmHash = new Hashtable();

        public cFILES_AlarmDef()
        {
            LoadArrayList = new ArrayList();
            AlarmHash.Clear();
        }

        public bool Load(string FileName)
        {
            bool sts = true;

            sts = Load_FileToArrayList(FileName, ref LoadArrayList);

            if (sts)
            {
                MakeHashtable();
            }

            return sts;
        }

        /// <summary>
        /// A row whose key is already present makes Hashtable.Add throw, so the first definition of
        /// a key is kept; rows with fewer than two cells throw too and are skipped.
        /// </summary>
        private void MakeHashtable()
        {
            AlarmHash.Clear();
            foreach (System.String [] LineArray in LoadArrayList)
            {
                try
                {
                    AlarmHash.Add(LineArray[0], LineArray[1]);
                }
                catch
                {
                }
            }
        }

        public string GetAlarmMsg(string num_str)
        {
            string OutMsg = "";
            string Header;

            if (num_str == "")
            {
                return OutMsg;
            }
            
            // The first two digits choose a two-letter group prefix; any pair not listed gives ??.
            switch (num_str.Substring(0, 2))
            {
                case "01":
                    Header = "EX";
                    break;

                case "02":
                    Header = "EC";
                    break;

                case "03":
                    Header = "SV";
                    break;

                case "04":
                    Header = "NC";
                    break;

                case "05":
                    Header = "IO";
                    break;

                case "06":
                    Header = "SP";
                    break;

                case "07":
                    Header = "SM";
                    break;

                case "08":
                    Header = "SL";
                    break;

                case "09":
                    Header = "CM";
                    break;

                case "10":
                    Header = "ES";
                    break;

                case "11":
                    Header = "FC";
                    break;

                case "90":
                    Header = "OM";
                    break;

                default:    // 全データあり初期値
                    Header = "??";
                    break;
            }

            try
            {
                // The key is the prefix plus the next four characters, so "0312345678" gives
                // SV1234, and the last four characters 5678 are added as text, giving "SV1234 5678
                // " followed by the message. A key missing from AlarmHash yields null, so the
                // message part is empty.
                string Midle = Header + num_str.Substring(2, 4);
                Object msg = AlarmHash[Midle];
                try
                {
                    // A six-character input such as "031234" has no last part, so Substring throws
                    // and the result is "SV1234 " plus the message.
                    string Last = num_str.Substring(6, 4);
                    OutMsg = Midle + " " + Last + " " + msg;
                }
                catch
                {
                    OutMsg = Midle + " " + msg;
                }
            }
            catch
            {
                // Reached when the input is shorter than six characters, because the Substring
                // that builds the key throws.
                OutMsg = "UNKNOWN_ERROR";
            }

            return OutMsg;
        }
    }
}
