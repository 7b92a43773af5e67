/*
 * Loads a CSV-style file of position and feed rows and reads the X, Y and Z absolute positions and
 * the feed rate from it. FieldTable pairs each eID with a row symbol and a column, and the
 * constructor indexes it by ID. Three GetFieldValue overloads return the same cell as text, double
 * or int. Load must have filled LoadArrayList before any lookup.
 */
namespace Rendatix.MtConnect.Files
{
    public class cFILES_Pdsp_C00 : cFILES_CsvFilesBase
    {
        public System.Collections.ArrayList LoadArrayList;

        public enum eID
        {
            ABSPOS_X,
            ABSPOS_Y,
            ABSPOS_Z,
            FEEDRATE,
        }

        public struct stField
        {
            public eID ID;
            public string Symbol;
            public int Pos;
            public stField(eID ID, string Symbol, int Pos)
            {
                this.ID = ID;
                this.Symbol = Symbol;
                this.Pos = Pos;
            }
        }
        /// <summary>
        /// The three absolute positions share row P03 in columns 1 to 3, while the feed rate sits
        /// in column 1 of a separate row, X01.
        /// </summary>
        public stField[] FieldTable =
            {
                new stField(eID.ABSPOS_X, "P03", 1),
                new stField(eID.ABSPOS_Y, "P03", 2),
                new stField(eID.ABSPOS_Z, "P03", 3),
                new stField(eID.FEEDRATE, "X01", 1),
            };
        private System.Collections.Hashtable FieldInfo = new System.Collections.Hashtable();

        public cFILES_Pdsp_C00()
        {
            LoadArrayList = new System.Collections.ArrayList();

            FieldInfo.Clear();
            foreach (stField val in FieldTable)
            {
                FieldInfo.Add(val.ID, val);
            }
        }
        public bool Load(string FileName)
        {
            bool Ans = Load_FileToArrayList(FileName, ref LoadArrayList);
            return Ans;
        }
        /// <summary>
        /// Unlike the numeric overloads, this one does not reset Val, so a failed lookup can leave
        /// the caller's earlier text in place.
        /// </summary>
        public bool GetFieldValue(eID ID, ref string Val)
        {
            bool Rslt = true;
            try
            {
                stField fi = (stField)FieldInfo[ID];
                if (GetFiledValue(fi.Symbol, fi.Pos, ref LoadArrayList, ref Val) != true)
                {
                    Rslt = false;
                }
            }
            catch
            {
                Rslt = false;
            }

            return Rslt;
        }

        public bool GetFieldValue(eID ID, ref double Val)
        {
            bool Rslt = true;
            string sVal = string.Empty;

            // Cleared up front so that a missing row, or a cell that double.Parse rejects, hands
            // back 0.0 alongside the false result.
            Val = 0.0;

            try
            {
                stField fi = (stField)FieldInfo[ID];
                if (GetFiledValue(fi.Symbol, fi.Pos, ref LoadArrayList, ref sVal) == true)
                {
                    Val = double.Parse(sVal);
                }
                else
                {
                    Rslt = false;
                }
            }
            catch
            {
                Rslt = false;
            }

            return Rslt;
        }

        public bool GetFieldValue(eID ID, ref int Val)
        {
            bool Rslt = true;
            string sVal = string.Empty;

            // Follows the same pattern as the double overload: Val is 0 on failure. A cell with a
            // decimal point, such as 12.5, fails int.Parse.
            Val = 0;

            try
            {
                stField fi = (stField)FieldInfo[ID];
                if (GetFiledValue(fi.Symbol, fi.Pos, ref LoadArrayList, ref sVal) == true)
                {
                    Val = int.Parse(sVal);
                }
                else
                {
                    Rslt = false;
                }
            }
            catch
            {
                Rslt = false;
            }

            return Rslt;
        }

    }
}
