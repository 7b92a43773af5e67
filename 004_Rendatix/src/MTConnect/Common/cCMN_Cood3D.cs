/*
 * Holds X, Y and Z as text, with a copy constructor and read-only properties that return each axis
 * multiplied by 25.4 as text.
 */
using System;

namespace Rendatix.MtConnect.Common
{
    public class cCMN_Cood3D
    {
        public string X;
        public string Y;
        public string Z;
        public cCMN_Cood3D()
        {
            this.X = string.Empty;
            this.Y = string.Empty;
            this.Z = string.Empty;
        }
        public cCMN_Cood3D(cCMN_Cood3D Prev)
        {
            this.X = Prev.X;
            this.Y = Prev.Y;
            this.Z = Prev.Z;
        }
        public string Inch2Metric(string val_str)
        {
            string Ret = string.Empty;
            try
            {
                // Trailing white space is cut before parsing. The value is scaled by 25.4 and
                // shown with three decimals, so "1.5" gives "38.100". Any failure, null included,
                // gives "?".
                double val_d = double.Parse(val_str.TrimEnd());
                Ret = (val_d * 25.4).ToString("0.000");
            }
            catch
            {
                Ret = "?";
            }
            return Ret;
        }
        public string Inch_X
        {
            get { return (Inch2Metric(this.X)); }
        }
        public string Inch_Y
        {
            get { return (Inch2Metric(this.Y)); }
        }
        public string Inch_Z
        {
            get { return (Inch2Metric(this.Z)); }
        }
    }
}
