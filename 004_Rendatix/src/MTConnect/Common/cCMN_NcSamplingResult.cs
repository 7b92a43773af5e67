/*
 * Records the outcome of sampling one NC: a summary result, an optional text, the BCommLib result
 * with its cause code, and when the result was made. NcArrayListIdx and NcListViewIdx tie the
 * result to an entry in an array list and to a list view row. Two constructors stamp the current
 * local time, while the copy constructor keeps the source's time.
 */
using System;
using System.Windows.Forms;
using Rendatix.BCommLib;

namespace Rendatix.MtConnect.Common
{
    public class cCMN_NcSamplingResult
    {
        public int NcArrayListIdx;
        public int NcListViewIdx;
        public eSummaryResult SummaryResult;
        public string OptStr;
        public Rendatix.BCommLib.Result BCommResult;
        public int BCommResultCause;
        public DateTime LastUpdateDateTime;

        /// <summary>
        /// Starts as a success with cause 0. OptStr is left null and both indices are left at 0.
        /// </summary>
        public cCMN_NcSamplingResult()
        {
            SummaryResult = eSummaryResult.OK;
            BCommResult = Rendatix.BCommLib.Result.OK;
            BCommResultCause = 0;

            LastUpdateDateTime = DateTime.Now;
        }

        /// <summary>
        /// The parameter names match the field names, so each assignment needs this. to reach the
        /// field.
        /// </summary>
        public cCMN_NcSamplingResult(eSummaryResult SummaryResult, string OptStr, Rendatix.BCommLib.Result BCommResult, int BCommResultCause)
        {
            this.SummaryResult = SummaryResult;
            this.OptStr = OptStr;
            this.BCommResult = BCommResult;
            this.BCommResultCause = BCommResultCause;

            LastUpdateDateTime = DateTime.Now;
        }

        public cCMN_NcSamplingResult(cCMN_NcSamplingResult Src)
        {
            NcArrayListIdx = Src.NcArrayListIdx;
            NcListViewIdx = Src.NcListViewIdx;

            SummaryResult = Src.SummaryResult;
            OptStr = Src.OptStr;
            BCommResult = Src.BCommResult;
            BCommResultCause = Src.BCommResultCause;

            // The source's timestamp is kept, so a copy still shows when the original sample was
            // taken.
            LastUpdateDateTime = Src.LastUpdateDateTime;
        }

		/// <summary>
		/// Only OK has an explicit value, 0, and the rest count up from 1 to 5 in order. Because of
		/// this, default(eSummaryResult) is OK.
		/// </summary>
		public enum eSummaryResult
		{
            OK = 0,
			CommError,
			FileAccessError,
            WorkFolderNotExist,
            DataError,
            AdapterError
		}
    }
}
