/*
 * Loads a CSV-style file and turns its macro rows into 500 values, one per macro number from 500
 * to 999. The values fill a caller-supplied array in place.
 */
namespace Rendatix.MtConnect.Files
{
    public class cFILES_Macro_C00 : cFILES_CsvFilesBase
    {
        public System.Collections.ArrayList LoadArrayList;

        public cFILES_Macro_C00()
        {
            LoadArrayList = new System.Collections.ArrayList();
        }

        public bool Load(string FileName)
        {
            bool Ans = Load_FileToArrayList(FileName, ref LoadArrayList);
            return Ans;
        }

        /// <summary>
        /// Row symbols are "C" plus the macro number, so index 0 reads column 1 of row C500 and
        /// index 499 reads C999. An empty cell marks the entry null, and other text must parse as a
        /// double. The loop goes on past failures, so op_str ends up holding the number of the last
        /// failing entry.
        /// </summary>
        public bool GetMacroValue(ref Common.cCMN_MacroValue[] macro_vals, ref string op_str)
        {
            bool res = true;
            int iMacroNoStart = 500;

            // Any other length is rejected before a single entry is written.
            if (macro_vals.Length != 500)
            {
                return false;
            }

            for (int i = 0; i < macro_vals.Length; i++)
            {
                string stValue = string.Empty;
                string sFname = "C" + (iMacroNoStart + i).ToString("000");
                try
                {
                    if (GetFiledValue(sFname, 1, ref LoadArrayList, ref stValue) == true)
                    {
                        if (stValue == "")
                        {
                            macro_vals[i].SetNull();
                        }
                        else
                        {
                            macro_vals[i].SetValue(double.Parse(stValue));
                        }
                    }
                    else
                    {
                        op_str = (iMacroNoStart + i).ToString("000");
                        res = false;
                    }
                }
                catch
                {
                    op_str = (iMacroNoStart + i).ToString("000");
                    res = false;
                }
            }
            return res;
        }
    }
}
