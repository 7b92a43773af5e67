/*
 * Holds a work-offset CSV file as rows keyed by symbol, with the axis values in fields 1 to 6.
 * Offset number 0 maps to row H01, numbers 1 to 6 map to rows G54 to G59, and numbers 7 to 54 map
 * to rows X01 to X48; other numbers have no row. Reads come from OriginalArrayList and writes go
 * to DestArrayList, which Save writes, so CopyAll should run before any edits to keep the
 * untouched rows. Load empties DestArrayList when it succeeds.
 */
using System;

using System.Collections;

namespace Rendatix.FILES
{
	public class cFILES_POSN : cFILES_CsvFilesBase
	{
		public ArrayList OriginalArrayList;
		public ArrayList DestArrayList;
		
		public cFILES_POSN()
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

		/// <summary>
		/// Returns an empty string for numbers outside 0 to 54, which callers treat as invalid. For
		/// example, 3 gives G56 and 10 gives X04.
		/// </summary>
		private String MakeSymbol(Int32 number)
		{
			String Sym="";
			
			if(number==0){
				Sym="H01";
			}else if(number>=1 && number<=6){
				Sym="G"+(number+53).ToString("00");
			}else if(number>=7 && number<=54){
				Sym="X"+(number-6).ToString("00");
			}

			return Sym;
		}
		
		/// <summary>
		/// Axis 1 to 6 is used directly as the field position after the symbol; any other axis
		/// yields -1.
		/// </summary>
		private Int32 MakePos(Int32 axis)
		{
			Int32 Pos;
			
			if(axis>=1 && axis <=6){
				Pos=axis;
			}else{
				Pos=-1;
			}

			return Pos;
		}

        public double GetG54Value(Int32 number, Int32 axis)
        {
            double val;
            String strVal = string.Empty;

            String Sym = MakeSymbol(number);
            // An invalid number or axis returns 0 rather than an error, so it cannot be told apart
            // from a stored zero.
            if (Sym == "") return (0);
            Int32 Pos = MakePos(axis);
            if (Pos == -1) return (0);
            try
            {
                GetFiledValue(Sym, Pos, ref OriginalArrayList, ref strVal);
                // A missing row or a row that is too short leaves strVal empty, so double.Parse
                // throws and the value becomes 0.0.
                val = double.Parse(strVal);
            }
            catch
            {
                val = 0.0;
            }
            return (val);
        }

        /// <summary>
        /// With axis -1, this fills data[0] to data[5] with axes 1 to 6; otherwise it stores the
        /// one axis in data[0]. ret turns false only if writing into data throws, such as when data
        /// is null or too short, because GetG54Value returns 0 on its own errors.
        /// </summary>
        public Boolean GetZofs(Int32 number, Int32 axis, ref Double[] data)
        {
            Boolean ret = true;

            if (axis == -1)
            {
                Int32 pos = 0;
                for (Int32 axi = 1; axi <= 6; axi++)
                {
                    try
                    {
                        data[pos++] = GetG54Value(number, axi);
                    }
                    catch
                    {
                        ret = false;
                    }
                }
            }
            else
            {
                try
                {
                    data[0] = GetG54Value(number, axis);
                }
                catch
                {
                    ret = false;
                }
            }

            return ret;
        }

        public Boolean SetG54Value(Int32 number, Int32 axis, double value, Int32 unit)
        {
            String Sym = MakeSymbol(number);
            if (Sym == "") return false;
            Int32 Pos = MakePos(axis);
            if (Pos == -1) return false;

            String wkrVal;

            // Axes 1 to 3 follow unit, with three decimals for unit 0 and four otherwise, while
            // axes 4 to 6 always use three. For example, 12.5 on axis 2 with unit 1 becomes
            // 12.5000. The default case is not reached, because MakePos has already rejected other
            // axes.
            switch (axis)
            {
                case 1:
                case 2:
                case 3:
                    if (unit == 0)
                    {
                        wkrVal = value.ToString("0.000");
                    }
                    else
                    {
                        wkrVal = value.ToString("0.0000");
                    }
                    break;
                case 4:
                case 5:
                case 6:
                    wkrVal = value.ToString("0.000");
                    break;
                default:
                    wkrVal = "";
                    break;
            }
            // Returns true even when neither list has a row for the symbol and nothing changes.
            SetFiledValue(Sym, Pos, ref OriginalArrayList, ref DestArrayList, wkrVal);

            return true;
        }
	}
}
