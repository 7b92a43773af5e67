/*
 * Represents a time-series data item whose ToString gives a pipe-separated line of name, sample
 * count, rate and space-separated values.
 */
using Rendatix;
using System;
using System.Linq;

namespace MTConnect
{
    public class TimeSeries : DataItem
    {
        public double Rate { get; set; }

        public double[] mValues;
        /// <summary>Values.</summary>
        public double[] Values
        {
            get
            {
                return mValues;
            }
            set
            {
                mValues = value;
                // Assigning through Values marks the item changed; writing mValues directly does
                // not.
                mChanged = true;
            }
        }

        /// <summary>TimeSeries Constructor.</summary>
        /// <param name="name">Object Name.</param>
        /// <param name="rate">Rate.</param>
        public TimeSeries(string name, double rate = 0) : base(name)
        {
            mNewLine = true;
            Rate = rate;
        }

        // ToString
        public override string ToString()
        {
            // Rate 0 leaves the rate field empty: name x with values 1.5 and 2 gives "x|2||1.5 2".
            string rate = (Rate == 0) ? "" : Rate.ToString();
            string vals;
            int count;

            if (mValues != null)
            {
                vals = String.Join(" ", Values.Select(p => p.ToString()).ToArray());
                count = Values.Count();
            }
            else
            {
                // Without values the line ends with count 0 and an empty value field, as in
                // "x|0||".
                count = 0;
                vals = "";
            }
            return mName + "|" + count.ToString() + "|" + rate + "|" + vals;
        }
    }
}
