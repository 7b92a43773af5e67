/*
 * Holds a macro CSV file. Load reads it into OriginalArrayList and empties DestArrayList when it
 * succeeds. Values are read from OriginalArrayList, and edits go into DestArrayList, which Save
 * writes. Calling CopyAll after Load and before any edits makes Save write every row, with the
 * edited rows replaced. Macro N is field 1 of the row keyed C plus N padded to three digits.
 */
using System;

using System.Collections;

namespace Rendatix.FILES
{
	public class cFILES_MCRN : cFILES_CsvFilesBase
	{
		public ArrayList OriginalArrayList;
		public ArrayList DestArrayList;
		
		public cFILES_MCRN()
		{
            OriginalArrayList=new ArrayList();
            DestArrayList=new ArrayList();
		}
		
		public Boolean Load(String FileName)
		{
			Boolean ret=true;
			
			String rdlin = string.Empty;
			String dbgmsg = string.Empty;

			ret=Load_FileToArrayList(FileName, ref OriginalArrayList);
			// Clearing only on success keeps earlier edits when the file cannot be read.
			if(ret==true)DestArrayList.Clear();
			return ret;
		}

        public void CopyAll()
        {
            DestArrayList.Clear();
            foreach (Object i in OriginalArrayList)
            {
                DestArrayList.Add(i);
            }
        }
		
		public Boolean Save(String FileName, Boolean crlf)
		{
			return Save_FileFromArrayList(FileName, ref DestArrayList, crlf, false);
		}

        public double GetMacroValue(Int32 number, ref Boolean null_val)
        {
            double val;
            String macVal = string.Empty;
            String Sym = "C" + number.ToString("000");
            try
            {
                GetFiledValue(Sym, 1, ref OriginalArrayList, ref macVal);
                // An empty field, a missing row or a row that is too short all leave macVal empty,
                // which reports null_val true and returns 0.
                if (macVal == "")
                {
                    null_val = true;
                    val = 0;
                }
                else
                {
                    val = double.Parse(macVal);
                    null_val = false;
                }
            }
            catch
            {
                // Only a parse error lands here, and null_val keeps whatever the caller passed in.
                val = 0.0;
            }
            return (val);
        }

        public Boolean SetMacroValue(Int32 number , double macro_val , Boolean null_val , Int32 unit)
        {
            String wkrVal;
			String Sym="C" + number.ToString("000");

			if(null_val == false) {
				if(unit == 0){
					wkrVal=macro_val.ToString("0.000");
				}else{
					wkrVal=macro_val.ToString("0.0000");
				}
			}else{
				// A null value is stored as an empty field, which GetMacroValue treats as null
				// once the saved file is loaded again.
				wkrVal = "";
			}
			SetFiledValue(Sym, 1 , ref OriginalArrayList , ref DestArrayList, wkrVal );
			return (true);
		}
	}
}
