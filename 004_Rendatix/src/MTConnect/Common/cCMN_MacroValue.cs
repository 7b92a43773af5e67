/*
 * A numeric value paired with a Null flag, which starts true. SetValue clears the flag, and
 * SetNull sets it again and resets Value to 0.
 */
namespace Rendatix.MtConnect.Common
{
    public class cCMN_MacroValue
    {
        public bool Null;
        public double Value;
        public cCMN_MacroValue()
        {
            this.Null = true;
            this.Value = 0;
        }
        public cCMN_MacroValue(cCMN_MacroValue Prev)
        {
            this.Null = Prev.Null;
            this.Value = Prev.Value;
        }
        //----------------------
        public void SetValue(double Value)
        {
            this.Null = false;
            this.Value = Value;
        }
        //----------------------
        public void SetNull()
        {
            this.Null = true;
            this.Value = 0;
        }
    }

}
