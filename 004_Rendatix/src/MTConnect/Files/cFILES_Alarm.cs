/*
 * Reads a CSV alarm status file and gives out the current alarm codes held in its row whose first
 * cell is E01. Load fills LoadArrayList through the base class loader, and GetCurrAlarm must be
 * called after it to copy columns 1 onward of that row into a caller's array. FieldTable pairs
 * each eID with that row symbol and a column number.
 */
using System.IO;       // usingを追加
using System.Text;     // usingを追加
using System.Collections;
using System.Windows.Forms ;

namespace Rendatix.MtConnect.Files
{
    /// <summary>
    ///     エラー状態のファイル操作クラス
    /// </summary>
    public class cFILES_Alarm : cFILES_CsvFilesBase
    {
        /// <summary>
        /// Eighteen alarm slots; value n matches column n+1 of the E01 row, as FieldTable lists.
        /// </summary>
        public enum eID
        {
            CurrAlarm1 = 0, CurrAlarm2, CurrAlarm3, CurrAlarm4, CurrAlarm5, CurrAlarm6, CurrAlarm7, CurrAlarm8, CurrAlarm9,
            CurrAlarm10, CurrAlarm11, CurrAlarm12, CurrAlarm13, CurrAlarm14, CurrAlarm15, CurrAlarm16, CurrAlarm17, CurrAlarm18
        };

        public struct stField
        {
            public eID ID;
            public string Symbol;
            public int Pos;

            public stField (eID ID, string Symbol, int Pos)
            {
                this.ID     = ID;
                this.Symbol = Symbol;
                this.Pos    = Pos;
            }
        }

        /// <summary>
        /// Column positions start at 1 because cell 0 of each CSV row is the row symbol.
        /// </summary>
        public stField[] FieldTable = new stField[] {   new stField (eID.CurrAlarm1,    "E01", 1),
                                                        new stField (eID.CurrAlarm2,    "E01", 2),
                                                        new stField (eID.CurrAlarm3,    "E01", 3),
                                                        new stField (eID.CurrAlarm4,    "E01", 4),
                                                        new stField (eID.CurrAlarm5,    "E01", 5),
                                                        new stField (eID.CurrAlarm6,    "E01", 6),
                                                        new stField (eID.CurrAlarm7,    "E01", 7),
                                                        new stField (eID.CurrAlarm8,    "E01", 8),
                                                        new stField (eID.CurrAlarm9,    "E01", 9),
                                                        new stField (eID.CurrAlarm10,   "E01", 10),
                                                        new stField (eID.CurrAlarm11,   "E01", 11),
                                                        new stField (eID.CurrAlarm12,   "E01", 12),
                                                        new stField (eID.CurrAlarm13,   "E01", 13),
                                                        new stField (eID.CurrAlarm14,   "E01", 14),
                                                        new stField (eID.CurrAlarm15,   "E01", 15),
                                                        new stField (eID.CurrAlarm16,   "E01", 16),
                                                        new stField (eID.CurrAlarm17,   "E01", 17),
                                                        new stField (eID.CurrAlarm18,   "E01", 18),

        };

        private const int ALARM_NUM = 18;
        /// <summary>
        /// Rows of the last loaded file, each a string[] of CSV cells; it is public, so callers can
        /// read or replace it directly.
        /// </summary>
        public ArrayList LoadArrayList;

        public cFILES_Alarm()
        {
            LoadArrayList = new ArrayList();
        }

        public bool Load(string FileName)
        {
            bool sts = true;

            // On failure the list is either unchanged (missing file) or holds the rows read before
            // the error.
            sts = Load_FileToArrayList(FileName, ref LoadArrayList);

            return sts;
        }

        public bool GetCurrAlarm(ref string[] Alarms)
        {
            bool sts = true;
            bool loop = true;
            int idx = 0;
  
            // Fills Alarms[idx] from column idx+1 of the E01 row until the array is full or a
            // column is missing. With Alarms of length 3 and row E01,a,b the loop sets a and b,
            // finds no column 3, and returns false, leaving Alarms[2] as it was.
            while (loop)
            {
                string val = "";
                if (GetFiledValue("E01", idx + 1, ref LoadArrayList, ref val))
                {
                    Alarms[idx] = val;
                    if (idx == (Alarms.Length - 1))
                    {
                        loop = false;
                    }
                    else
                    {
                        idx++;
                    }
                }
                else
                {
                    sts = false;
                    loop = false;
                }
            }

            return sts;
        }
    }
}
