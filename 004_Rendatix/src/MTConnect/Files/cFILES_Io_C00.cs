/*
 * Loads a CSV-style file of symbol rows and reads integer signals out of it by ID. FieldTable
 * pairs each eID with a row symbol and a column position, and the constructor indexes that table
 * by ID. GetFieldValue looks the pair up, fetches the cell from the rows that Load stored and
 * parses it, so Load must run first.
 */
namespace Rendatix.MtConnect.Files
{
    public class cFILES_Io_C00 : cFILES_CsvFilesBase
    {
        public System.Collections.ArrayList LoadArrayList;

        public enum eID
        {
            M00,
            M30_1,
            M30_2,
            AUTO,
            STL,
            MEMOK,
            MEMMOD,
            ALM,
            ALMLV1,
            ALMLV2,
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
        /// An entry such as ALM reads column 34 of row H01. Each ID may appear only once, because
        /// Hashtable.Add in the constructor throws on a duplicate key.
        /// </summary>
        public stField[] FieldTable =
            {
                new stField(eID.M00, "H01", 1),
                new stField(eID.M30_1, "H01", 2),
                new stField(eID.M30_2, "H01", 3),
                new stField(eID.AUTO, "H01", 28),
                new stField(eID.STL, "H01", 29),
                new stField(eID.MEMOK, "H01", 30),
                new stField(eID.MEMMOD, "H01", 31),
                new stField(eID.ALM, "H01", 34),
                new stField(eID.ALMLV1, "H01", 36),
                new stField(eID.ALMLV2, "H01", 37),
            };
        private System.Collections.Hashtable FieldInfo = new System.Collections.Hashtable();

        public cFILES_Io_C00()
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
        public bool GetFieldValue(eID ID, ref int Val)
        {
            bool Rslt = true;
            string sVal = string.Empty;
            try
            {
                // An ID with no table entry yields null here, and the unboxing cast throws; the
                // catch turns that into false.
                stField fi = (stField)FieldInfo[ID];
                if (GetFiledValue(fi.Symbol, fi.Pos, ref LoadArrayList, ref sVal) == true)
                {
                    // A non-integer cell makes int.Parse throw; Val then keeps its old value and
                    // the result is false.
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
