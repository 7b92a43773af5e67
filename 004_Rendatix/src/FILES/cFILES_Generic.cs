/*
 * Loads one CSV file into OriginalArrayList, reads values from it, and writes edits into
 * DestArrayList, which Save writes out. SetMacroValue only adds or replaces rows in DestArrayList,
 * so CopyAll must run before Save for unedited rows to be kept. Macro values sit at field 1 of
 * rows keyed C followed by a three-digit number.
 */
using System;

using System.Collections;

namespace Rendatix.FILES
{
	public class cFILES_Generic : cFILES_CsvFilesBase
	{
		public ArrayList OriginalArrayList;
		public ArrayList DestArrayList;
		
		public cFILES_Generic()
		{
            OriginalArrayList=new ArrayList();
            DestArrayList=new ArrayList();
		}
		
		public Boolean Load(String FileName)
		{
			Boolean ret=true;
			
			String rdlin = string.Empty;
			String dbgmsg = string.Empty;

			// A successful Load here does not clear DestArrayList, so earlier edits remain until
			// CopyAll runs.
			ret=Load_FileToArrayList(FileName, ref OriginalArrayList);
			return ret;
		}
		
		/// <summary>
		/// Copies row references only; SetFiledValue edits a copy of a row, so OriginalArrayList
		/// keeps the loaded values.
		/// </summary>
		public void CopyAll()
		{
			DestArrayList.Clear();
			foreach(Object i in OriginalArrayList){
				DestArrayList.Add(i);
			}
		}
		
		public Boolean Save(String FileName, Boolean crlf)
		{
			return Save_FileFromArrayList(FileName, ref DestArrayList, crlf, false);
		}

        public Boolean GetSpecificFieldValue(String Sym, Int32 Pos, out String Val)
		{
			Boolean ret;
			String val = string.Empty;

			if(GetFiledValue(Sym, Pos, ref OriginalArrayList, ref val)){
				ret=true;
			}else{
				ret=false;
			}

            Val = val;

			return ret;
		}

		public double GetMacroValue(Int32 number, ref Boolean null_val)
		{
			double val;
			String macVal = string.Empty;
			// The key for number 7 is C007. Numbers above 999 keep all their digits, so 1234 gives
			// C1234.
			String Sym = "C" + number.ToString("000");
			try
			{
				GetFiledValue(Sym, 1, ref OriginalArrayList, ref macVal);
                // A missing row or a row that is too short also leaves macVal empty, so it too
                // reports null_val true and returns 0.
                if (macVal == "")
				{
					null_val = true;
					val=0;
				}
				else
				{
					val=double.Parse(macVal);
					null_val = false;
				}
			}
			catch
			{
				// A parse failure returns 0 without setting null_val, so the caller's previous
				// flag stays.
				val=0.0;
			}
			return(val);
		}
		
		public Boolean SetMacroValue(Int32 number , double macro_val , Boolean null_val , Int32 unit)
		{
			String wkrVal;
			String Sym="C" + number.ToString("000");

			if(null_val == false) {
				if(unit == 0){
					// unit 0 gives three decimals and any other unit gives four; for example, 1.5
					// becomes 1.500 or 1.5000.
					wkrVal=macro_val.ToString("0.000");
				}else{
					wkrVal=macro_val.ToString("0.0000");
				}
			}else{
				wkrVal = "";
			}
			// Always returns true, even when neither list has the key and nothing changed.
			SetFiledValue(Sym, 1, ref OriginalArrayList, ref DestArrayList, wkrVal );
			return (true);
		}


		
	}
	
}
