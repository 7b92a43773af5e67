/*
 * Holds one machine status record parsed from text fields. SetVals marks the record enabled and
 * parses each field with its own fallback, and the copy constructor copies every field.
 */
using System;

namespace Rendatix.MtConnect.Common
{
    public class cCMN_MachineStatus
    {
        public bool Enable = false;
        public DateTime Date;
        public int StatusCode;
        public eCMN_NcConv NcConv;
        public string ErrOrNumber;
        public string Folder;

        public cCMN_MachineStatus()
        {
            this.Enable = false;
            this.Date = new DateTime();
            this.StatusCode = 0;
            this.NcConv = eCMN_NcConv.NC;
            this.ErrOrNumber = string.Empty;
            this.Folder = string.Empty;
        }
        public cCMN_MachineStatus(cCMN_MachineStatus Prev)
        {
            this.Enable = Prev.Enable;
            this.Date = Prev.Date;
            this.StatusCode = Prev.StatusCode;
            this.NcConv = Prev.NcConv;
            this.ErrOrNumber = Prev.ErrOrNumber;
            this.Folder = Prev.Folder;
        }
        public void SetVals(string Str_date, string Str_StatusCode, string Str_NcConv, string Str_Number, string Str_Folder)
        {
            this.Enable = true;
            SetDate(Str_date);
            try
            {
                // A status code that does not parse becomes 0.
                StatusCode = int.Parse(Str_StatusCode);
            }
            catch
            {
                StatusCode = 0;
            }
            SetNcConv(Str_NcConv);
            this.ErrOrNumber = Str_Number;
            SetFolder(Str_Folder);
        }
        public void SetDate(string Str)
        {
            try
            {
                // Expects year, month, day, hour, minute and second as digits at fixed offsets, 14
                // characters in all. A short or invalid string falls back to the fixed value
                // below.
                int yy = int.Parse(Str.Substring(0, 4));
                int mm = int.Parse(Str.Substring(4, 2));
                int dd = int.Parse(Str.Substring(6, 2));

                int hh = int.Parse(Str.Substring(8, 2));
                int tt = int.Parse(Str.Substring(10, 2));
                int ss = int.Parse(Str.Substring(12, 2));
                Date = new DateTime(yy, mm, dd, hh, tt, ss);

            }
            catch
            {
                Date = new DateTime(9999, 1, 1, 0, 0, 0);
            }
        }
        public void SetNcConv(string Str_NcConv)
        {
            try
            {
                int tmpNcConv = int.Parse(Str_NcConv);
                // Only the value 1 selects CONV; any other integer, or text that does not parse,
                // gives NC.
                if (tmpNcConv == 1)
                {
                    NcConv = eCMN_NcConv.CONV;
                }
                else
                {
                    NcConv = eCMN_NcConv.NC;
                }
            }
            catch
            {
                NcConv = eCMN_NcConv.NC;
            }
        }
        public void SetFolder(string Str)
        {
            // Drops the first and last characters and trims the rest, so "(abc )" gives "abc". A
            // string shorter than two characters makes Substring throw
            // ArgumentOutOfRangeException, and nothing here catches it.
            Folder = Str.Substring(1, Str.Length - 2);
            Folder = Folder.Trim();

        }
    }
}
