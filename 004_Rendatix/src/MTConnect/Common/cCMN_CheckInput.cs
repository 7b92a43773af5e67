/*
 * Checks and converts text typed into forms. The converters take a ref destination, return true on
 * success and write the destination only then, so a failed parse leaves the caller's value
 * unchanged. Also holds helpers for combo box lookup, rounding up, removing spaces and validating
 * file names.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.IO;


namespace Rendatix.MtConnect.Common
{
    public class cCMN_CheckInput
    {
        // 半角かどうかチェック
        public bool isHankaku(string str)
        {
            // Every character that is one byte in Shift_JIS is half-width, so the byte count
            // equals the length only for an all-half-width string: "ｱ" passes and "あ" does not.
            Encoding enc = Encoding.GetEncoding("Shift_JIS");
            int ByteCount = enc.GetByteCount(str);
            return (ByteCount == str.Length) ? true : false;
        }

        /// <summary>
        /// Both bounds are inclusive, and dst is assigned only when the length is within them.
        /// </summary>
        public bool StringLength(ref string dst,string src, int minlen, int maxlen)
        {
            bool Ret;
            if (src.Length >= minlen)
            {
                if (src.Length <= maxlen)
                {
                    dst = src;
                    Ret = true;
                }
                else
                {
                    Ret = false;
                }
            }
            else
            {
                Ret = false;
            }
            return Ret;
        }
        public bool StringLength(string src, int minlen, int maxlen)
        {
            bool Ret;
            if (src.Length >= minlen)
            {
                if (src.Length <= maxlen)
                {
                    Ret = true;
                }
                else
                {
                    Ret = false;
                }
            }
            else
            {
                Ret = false;
            }
            return Ret;
        }

        /// <summary>
        /// Any text int.Parse rejects, including overflow, returns false and leaves dst unchanged.
        /// </summary>
        public bool IsNumeric(ref int dst, string src)
        {
            bool Ret = true;
            try
            {
                int tmp = int.Parse(src);
                dst = tmp;
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        public bool IsNumeric(ref int dst, string src, bool hex)
        {
            bool Ret = true;
            try
            {
                int tmp;
                if (hex == true)
                {
                    // Hex text is read in base 16: "1F" gives 31.
                    tmp = System.Convert.ToInt32(src,16);
                }
                else
                {
                    tmp = int.Parse(src);
                }
                dst = tmp;
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        public bool IsNumeric(ref double dst, string src)
        {
            bool Ret = true;
            try
            {
                double tmp = double.Parse(src);
                dst = tmp;
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        /// <summary>
        /// min and max are inclusive, and dst is set only when the value is within them.
        /// </summary>
        public bool IsValidRange(ref int dst, string src, int min, int max)
        {
            bool Ret = true;
            try
            {
                int tmp = int.Parse(src);
                if ((tmp < min) || (max < tmp))
                {
                    Ret = false;
                }
                else
                {
                    dst = tmp;
                }
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        public bool IsValidRange(ref long dst, string src, long min, long max)
        {
            bool Ret = true;
            try
            {
                long tmp = long.Parse(src);
                if ((tmp < min) || (max < tmp))
                {
                    Ret = false;
                }
                else
                {
                    dst = tmp;
                }
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        public bool IsValidRange(ref double dst, string src, double min, double max)
        {
            bool Ret = true;
            try
            {
                double tmp = double.Parse(src);
                if ((tmp < min) || (max < tmp))
                {
                    Ret = false;
                }
                else
                {
                    dst = tmp;
                }
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        /// <summary>
        /// The limit itself fails here: with Limit 5, "5" returns false and "6" succeeds.
        /// </summary>
        public bool IsGreater(ref int dst, string src, int Limit)
        {
            bool Ret = true;
            try
            {
                int tmp = int.Parse(src);
                if (Limit < tmp)
                {
                    dst = tmp;
                }
                else
                {
                    Ret = false;
                }
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        public bool IsGreater(ref double dst, string src, double Limit)
        {
            bool Ret = true;
            try
            {
                double tmp = double.Parse(src);
                if (Limit < tmp)
                {
                    dst = tmp;
                }
                else
                {
                    Ret = false;
                }
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        /// <summary>
        /// The limit itself passes here: with Limit 5, "5" succeeds.
        /// </summary>
        public bool IsGreaterEqual(ref int dst, string src, int Limit)
        {
            bool Ret = true;
            try
            {
                int tmp = int.Parse(src);
                if (Limit <= tmp)
                {
                    dst = tmp;
                }
                else
                {
                    Ret = false;
                }
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }
        public bool IsGreaterEqual(ref double dst, string src, double Limit)
        {
            bool Ret = true;
            try
            {
                double tmp = double.Parse(src);
                if (Limit <= tmp)
                {
                    dst = tmp;
                }
                else
                {
                    Ret = false;
                }
            }
            catch
            {
                Ret = false;
            }
            return Ret;
        }

        // ComboBox(cbox)に登録されているitem文字列を調べ
        // 引数(in_str)と文字列が一致していたら、その選択Indexを返す。
        public int ConvertCboxItemsSelectedIdx(ComboBox cbox, string in_str)
        {
            // Returns the index of the first matching item, or 0 when none matches, so no match
            // and a match on the first item give the same result.
            int idx = 0;
            bool FFlag = false;

            // foreach casts each item to string, so an item of another type throws.
            foreach (string item in cbox.Items)
            {
                if (in_str == item)
                {
                    FFlag = true;
                    break;
                }
                else
                {
                    idx++;
                    continue;
                }
            }

            if (FFlag == false)
            {
                idx = 0;
            }

            return idx;
        }

        public double RoundUp(double indata, int digit)
        {
            double Ret;

            // Rounds toward positive infinity at digit decimals: 0.12341 with 4 gives 1234.1, then
            // 1235, then 0.1235, and -0.12345 gives -0.1234.
            double dm = Math.Pow(10.0, (double)digit);

            Ret = (Math.Ceiling((indata) * dm) / dm);

            return Ret;

        }


        public double ISO_RoundingRepeatability(double val)
        {
            double Ret = 0;

            // Values from 0.0039 up to below 0.004 become 0.0039 instead of rounding up to 0.004.
            // All other values round up at 4 decimals.
            if ((val < 0.004) && (val >= 0.0039))
            {
                Ret = 0.0039;
            }
            else
            {
                Ret = RoundUp(val, 4);
            }

            return Ret;
        }

        /// <summary>
        ///文字列中の空白を全削除
        /// </summary>
        /// <param name="str">調べる文字列</param>
        /// <returns>とった文字列</returns>
        public string TrimAll(string str)
        {
            string st = string.Empty;
            foreach (char c in str)
            {
                // Only the ASCII space is removed; tabs and other white space stay.
                if (c != ' ')
                {
                    st += c;
                }
            }
            return st;
        }


        /// <summary>
        /// ファイル名として使用できない文字列が含まれているか
        /// </summary>
        /// <param name="str">チェックする文字列</param>
        /// <returns>チェック結果（true:有効、false:無効）</returns>
        public bool IsValidFileName(string str)
        {
            bool Ret;

            //含まれているか調べる
            if (str.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0)
            {
                Ret = true;
            }
            else
            {
                Ret = false;
            }

            return Ret;
        }
    }
}
