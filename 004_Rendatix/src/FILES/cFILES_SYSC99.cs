/*
 * Holds a system CSV file and reads or writes named settings through a fixed table that maps each
 * eID to a row symbol and field position. The constructor copies FieldTable into the FieldInfo
 * hashtable keyed by eID, and the get and set methods look up the entry there before calling the
 * base field helpers. The getters read OriginalArrayList, while SetFieldValue writes into
 * DestArrayList, which Save writes out.
 */
using System;

using System.Collections;

namespace Rendatix.FILES
{
	public class cFILES_SYSC99 : cFILES_CsvFilesBase
	{
		public ArrayList OriginalArrayList;
		public ArrayList DestArrayList;
		/// <summary>
		/// Four settings share row D01 at fields 1, 3, 7 and 9, and the unit sits at field 1 of
		/// U01. Each eID must appear only once, because Hashtable.Add throws on a duplicate key
		/// during construction.
		/// </summary>
		public stField[] FieldTable=
        {
            new stField(eID.DbNumWorkCod_M , "D01", 1) ,
            new stField(eID.DbNumMacro_M , "D01", 3) ,
            new stField(eID.DbNumWorkCod_I , "D01", 7) , 
            new stField(eID.DbNumMacro_I , "D01", 9) ,
            new stField(eID.CurrUnit , "U01", 1) 
        };


		private Hashtable FieldInfo=new Hashtable();

		public struct stField
		{
			public eID ID;
			public String Symbol;
			public Int32 Pos;

			public stField(eID ID , String Symbol , Int32 Pos)
			{
				this.ID=ID;
				this.Symbol=Symbol;
				this.Pos=Pos;
			}
		}
		public enum eID
		{
			DbNumWorkCod_M,
			DbNumMacro_M,
			DbNumWorkCod_I,
			DbNumMacro_I,
			CurrUnit,			
		}


		
		public cFILES_SYSC99()
		{
			OriginalArrayList=new ArrayList();
            DestArrayList=new ArrayList();

			FieldInfo.Clear();
            foreach (stField inf in FieldTable)
			{
				FieldInfo.Add(inf.ID, inf);
			}
		}
		
		public Boolean Load(String FileName)
		{
			Boolean ret=true;
			
			String rdlin = string.Empty;
			String dbgmsg = string.Empty;

			ret=Load_FileToArrayList (FileName,ref OriginalArrayList);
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

		public String GetFieldValue(eID ID)
		{
			String val = string.Empty;

			try
			{
				// An ID missing from the table gives null, and unboxing null into the struct
				// throws, which the empty catch turns into an empty result.
				stField fld=(stField)FieldInfo[ID];
				GetFiledValue(fld.Symbol , fld.Pos , ref OriginalArrayList , ref val );
			}
			catch{}
			
			return val;
		}
		
		public Int32 GetFieldValueInt(eID ID)
		{
			Int32 val=0;
			String strVal = string.Empty;
			try
			{
				stField fld=(stField)FieldInfo[ID];
				GetFiledValue(fld.Symbol , fld.Pos , ref OriginalArrayList , ref strVal );
				// Int32.Parse throws on an empty or non-numeric field, and the method then returns
				// 0.
				val=Int32.Parse(strVal);
			}
			catch{}
			
			return val;
		}
		
		public void SetFieldValue(eID ID , String val)
		{
			try
			{
				stField fld=(stField)FieldInfo[ID];
				// Errors are swallowed, so a failed set is silent. When neither list has the
				// symbol, nothing is written.
				SetFiledValue(fld.Symbol , fld.Pos , ref OriginalArrayList , ref DestArrayList , val);
			}
			catch{}
		}
	}
}
