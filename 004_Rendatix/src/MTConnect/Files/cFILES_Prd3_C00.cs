/*
 * Loads a CSV-style file of status rows and fills a ten-slot machine status history. Slot 0 comes
 * from the current-status row C01, and slots 1 to 9 come from rows whose symbol starts with B.
 * Every slot is marked disabled first, then the rows are scanned in file order.
 */
namespace Rendatix.MtConnect.Files
{
    public class cFILES_Prd3_C00 : cFILES_CsvFilesBase
    {
        public System.Collections.ArrayList LoadArrayList;

        public cFILES_Prd3_C00()
        {
            LoadArrayList = new System.Collections.ArrayList();
        }

        public bool Load(string FileName)
        {
            bool Ans = Load_FileToArrayList(FileName, ref LoadArrayList);
            return Ans;
        }

        /// <summary>
        /// Get machine status history
        /// </summary>
        /// <param name="Hist">machine status history</param>
        /// <returns>success:true  fail:false</returns>
        public bool GetMachineStatusHist(ref Common.cCMN_MachineStatus[] Hist)
        {
            bool Rslt = true;

            // Slot indexes 0 to 9 are used directly below, so only a ten-element array is
            // accepted.
            if (Hist.Length != 10)
            {
                return false;
            }

            // All History Release
            foreach(Common.cCMN_MachineStatus ms in Hist)
            {
                ms.Enable = false;
            }

            // Machine Status Get and Format
            bool OutOfParam = false;
            foreach (string[] lineStr in LoadArrayList)
            {
                switch (lineStr[0])
                {
                    case "C01":

                        // Current status
                        Hist[0].SetVals(lineStr[1], lineStr[2], lineStr[3], lineStr[4], lineStr[5]);

                        break;

                    default:

                        // History Status
                        if (lineStr[0].Substring(0, 1) == "B")
                        {
                            // "B" is history.

                            try
                            {
                                // The four characters after B give the slot number, so B0003 goes
                                // to Hist[3]. B0000 matches neither branch and is ignored. A
                                // symbol that is too short or not numeric throws and is skipped by
                                // the empty catch.
                                int no = int.Parse(lineStr[0].Substring(1, 4));
                                if (no >= 1 && no <= 9)
                                {
                                    Hist[no].SetVals(lineStr[1], lineStr[2], lineStr[3], lineStr[4], lineStr[5]);
                                }
                                else if (no > 9)
                                {
                                    // number greater than 9 does not exist
                                    OutOfParam = true;
                                }
                            }
                            catch
                            {

                            }
                        }
                        break;
                }

                // finish when an unnecessary parameter was found
                if (OutOfParam == true)
                {
                    // Rows after the first B row numbered above 9 are never read, including a C01
                    // row that comes later.
                    break;
                }
            }

            return Rslt;
        }


    }

}
