/*
 * Loads a CSV-style file and reads the panel Mode as raw text. It uses a symbol-and-position
 * table: the constructor indexes FieldTable by ID, and GetFieldValue fetches the cell from the
 * rows that Load stored.
 */
namespace Rendatix.MtConnect.Files
{
    public class cFILES_Panel_C00 : cFILES_CsvFilesBase
    {
        public System.Collections.ArrayList LoadArrayList;

        public enum eID
        {
            Mode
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
        /// A new eID needs a matching entry here. Without one, the hashtable lookup finds nothing,
        /// the cast throws, and GetFieldValue returns false.
        /// </summary>
        public stField[] FieldTable =
            {
                new stField(eID.Mode, "K01", 1),
            };
        private System.Collections.Hashtable FieldInfo = new System.Collections.Hashtable();

        public cFILES_Panel_C00()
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
            bool res = true;
            string sFilePath = string.Empty;
            string stData = string.Empty;

            // Program file open
            res = Load_FileToArrayList(FileName, ref LoadArrayList);
            return res;
        }
        /// <summary>
        /// The cell text is passed back unparsed. Val is not cleared first, so after a false result
        /// it may still hold its earlier contents.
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

    }
}
