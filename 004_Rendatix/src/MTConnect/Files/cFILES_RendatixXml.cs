/*
 * Builds an MTConnect device XML file from a template, copying it line by line and expanding
 * placeholders. Lines holding %PlcM%, %PlcD% or %MacroVal% are repeated once per item enabled in
 * the settings lists. Other lines get device and unit names substituted, and %DeviceDefStart% and
 * %DeviceDefEnd% mark off a device block. CreateType1 fills the template for one device id, while
 * CreateType2 buffers the device block and replays it once per enabled NC entry. The device name
 * fields are shared and overwritten by each pass.
 */
using System;
using System.Text;

namespace Rendatix.MtConnect.Files
{
    public class cFILES_RendatixXml
    {
        /// <summary>
        /// The ? becomes the full id and the * the name. For M relay 12 with prefix M1 that gives
        /// id M1_plc_m0012 and name plc_m0012.
        /// </summary>
        private const string DataItemTemplate = "<DataItem category=\"EVENT\" id=\"?\" name=\"*\" type=\"VARIABLE\"/>";

        /// <summary>
        /// Classification of one template line; None means the line only needs the plain
        /// substitutions in Replace.
        /// </summary>
        private enum eReplaceSpecialWord
        {
            None,
            PlcM,
            PlcD,
            MacroVal,
            DeviceDefStart,
            DeviceDefEnd
        }

        private Common.cCMN_CmnObjs CmnObjs;
        private string BaseFilePath;
        private string OutFilePath;

        /// <summary>
        /// These four fields are all set to the same id before each expansion pass and are read by
        /// Replace and the item expanders.
        /// </summary>
        private string DevId;
        private string DevName;
        private string DevUuid;
        private string IdPrefix;
        private string LinearNativeUnitsStr;
        private string LinearUnitsStr;
        private string NativeUnits3DStr;
        private string Units3DStr;

        public cFILES_RendatixXml(Common.cCMN_CmnObjs CmnObjs, string BaseFilePath, string OutFilePath)
        {
            // CmnObjs must already hold loaded settings: the unit choice is read once here, and
            // the item lists are read on every expansion.
            this.CmnObjs = CmnObjs;
            this.BaseFilePath = BaseFilePath;
            this.OutFilePath = OutFilePath;

            // Unit Making
            if (CmnObjs.FILES_Settings.Items.System.Unit == Common.eCMN_Unit.METRIC)
            {
                LinearNativeUnitsStr = "MILLIMETER/SECOND";
                LinearUnitsStr = "MILLIMETER/SECOND";
                NativeUnits3DStr = "MILLIMETER_3D";
                Units3DStr = "MILLIMETER_3D";
            }
            else
            {
                // In inch mode only the native-unit strings switch to inch; the converted units
                // stay in millimetres.
                LinearNativeUnitsStr = "INCH/SECOND";
                LinearUnitsStr = "MILLIMETER/SECOND";
                NativeUnits3DStr = "INCH_3D";
                Units3DStr = "MILLIMETER_3D";
            }
        }
        /// <summary>
        /// Writes the output for a single device. Each template line is classified, item lines
        /// expand into many output lines, marker lines are dropped and the rest go through Replace.
        /// An exception on any line stops the loop and makes the result false, possibly after part
        /// of the output file is written.
        /// </summary>
        public bool CreateType1(string DevId)
        {
            bool Ans = true;

            this.DevId = DevId;
            DevName = DevId;
            DevUuid = DevId;
            IdPrefix = DevId;

            System.IO.StreamReader sr = null;
            System.IO.StreamWriter sw = null;
            try
            {
                // The reader honours a byte order mark in the template, while the writer is
                // created without one, so the output begins directly with the XML text.
                sr = new System.IO.StreamReader(BaseFilePath, new System.Text.UTF8Encoding());
                sw = new System.IO.StreamWriter(OutFilePath, false, new System.Text.UTF8Encoding(false));

                bool exclamation = false;
                while (sr.Peek() >= 0 && exclamation == false)
                {
                    try
                    {
                        string strLineIn = sr.ReadLine();
                        int Pos;
                        eReplaceSpecialWord rslt = SearchSpecialWord(strLineIn, out Pos);
                        switch (rslt)
                        {
                            case eReplaceSpecialWord.PlcM:
                                ReplacePlcM(sw, strLineIn);
                                break;
                            case eReplaceSpecialWord.PlcD:
                                ReplacePlcD(sw, strLineIn);
                                break;
                            case eReplaceSpecialWord.MacroVal:
                                ReplaceMacroVal(sw, strLineIn);
                                break;
                            case eReplaceSpecialWord.DeviceDefStart:
                            // Marker lines are left out of the output.
                            case eReplaceSpecialWord.DeviceDefEnd:
                                break;
                            default:
                                string strLineOut = Replace(strLineIn);
                                sw.WriteLine(strLineOut);
                                break;
                        }
                    }
                    catch
                    {
                        exclamation = true;
                    }
                }
                if (exclamation == true)
                {
                    Ans = false;
                }
            }
            catch
            {
                Ans = false;
            }
            finally
            {
                if (sr != null)
                {
                    sr.Close();
                }
                if (sw != null)
                {
                    sw.Close();
                }
            }
            return Ans;
        }
        /// <summary>
        /// Lines outside the device block are copied verbatim, with no placeholder substitution.
        /// Lines inside it are held in a memory stream, and at %DeviceDefEnd% that block is written
        /// once for every enabled entry of NcInfoArrayList, which must hold cNcInfo objects.
        /// Neither marker line reaches the output.
        /// </summary>
        public bool CreateType2(System.Collections.ArrayList NcInfoArrayList)
        {
            bool Ans = true;

            System.IO.StreamReader sr = null;
            System.IO.StreamWriter sw = null;
            System.IO.StreamWriter sw2 = null;
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            try
            {
                // Encoding.UTF8 puts a byte order mark at the start of the memory stream; the
                // UTF-8 reader in CreateDeviceDef detects and skips it.
                sw2 = new System.IO.StreamWriter(ms, System.Text.Encoding.UTF8);
                sr = new System.IO.StreamReader(BaseFilePath, new System.Text.UTF8Encoding());
                sw = new System.IO.StreamWriter(OutFilePath, false, new System.Text.UTF8Encoding(false));

                bool flgDeviceBlock = false;
                bool exclamation = false;
                while ((sr.Peek() >= 0) && (exclamation == false))
                {
                    try
                    {
                        string strLineIn = sr.ReadLine();
                        int Pos;
                        eReplaceSpecialWord rslt = SearchSpecialWord(strLineIn, out Pos);
                        switch (rslt)
                        {
                            case eReplaceSpecialWord.DeviceDefStart:
                                flgDeviceBlock = true;
                                break;
                            case eReplaceSpecialWord.DeviceDefEnd:
                                // Flushing pushes the buffered block lines into the memory stream
                                // before CreateDeviceDef rewinds and reads it; otherwise the tail
                                // of the block could be missing.
                                sw2.Flush();
                                if (CreateDeviceDef(NcInfoArrayList, sw, ms) == false)
                                {
                                    exclamation = true;
                                }
                                flgDeviceBlock = false;
                                break;
                            default:
                                if (flgDeviceBlock == false)
                                {
                                    sw.WriteLine(strLineIn);
                                    continue;
                                }
                                sw2.WriteLine(strLineIn);
                                break;

                        }
                    }
                    catch
                    {
                        exclamation = true;
                    }
                }
                if (exclamation == true)
                {
                    Ans = false;
                }
            }
            catch
            {
                Ans = false;
            }
            finally
            {
                if (sr != null)
                {
                    sr.Close();
                }
                if (sw != null)
                {
                    sw.Close();
                }
                if (sw2 != null)
                {
                    sw2.Dispose();
                }
                if (ms != null)
                {
                    ms.Dispose();
                }
            }
            return Ans;
        }

        /// <summary>
        /// Replays the buffered device block for each NC entry. The device fields are set from
        /// every entry, enabled or not, but only enabled entries produce output. A failing line
        /// stops that entry's replay and marks the result false, and the loop continues with the
        /// next entry. With entries A (enabled), B (disabled) and C (enabled), the block is written
        /// for A and then C, and the fields end up holding C.
        /// </summary>
        private bool CreateDeviceDef(System.Collections.ArrayList NcInfoArrayList, System.IO.StreamWriter Writer, System.IO.MemoryStream DeviceMs)
        {
            bool Ans = true;
            for (int i = 0; i < NcInfoArrayList.Count; i++)
            {
                Files.cFILES_Settings.cNcInfo NcInfo = (Files.cFILES_Settings.cNcInfo)NcInfoArrayList[i];

                // Program global variable set 
                DevId = NcInfo.Id;
                DevName = NcInfo.Id;
                DevUuid = NcInfo.Id;
                IdPrefix = NcInfo.Id;

                if (NcInfo.Enable == true)
                {
                    // Rewinding is needed because the previous entry's reader left the stream at
                    // its end.
                    DeviceMs.Seek(0, System.IO.SeekOrigin.Begin);
                    System.IO.StreamReader sr2 = new System.IO.StreamReader(DeviceMs, System.Text.Encoding.UTF8);
                    bool exclamation = false;
                    while (sr2.Peek() >= 0 && exclamation == false)
                    {
                        try
                        {
                            string strLineIn = sr2.ReadLine();
                            int Pos;
                            eReplaceSpecialWord rslt = SearchSpecialWord(strLineIn, out Pos);
                            switch (rslt)
                            {
                                case eReplaceSpecialWord.PlcM:
                                    ReplacePlcM(Writer, strLineIn);
                                    break;
                                case eReplaceSpecialWord.PlcD:
                                    ReplacePlcD(Writer, strLineIn);
                                    break;
                                case eReplaceSpecialWord.MacroVal:
                                    ReplaceMacroVal(Writer, strLineIn);
                                    break;
                                default:
                                    string strLineOut = Replace(strLineIn);
                                    Writer.WriteLine(strLineOut);
                                    break;
                            }
                        }
                        catch
                        {
                            exclamation = true;
                            Ans = false;
                        }
                    }
                }
            }
            return Ans;
        }

        /// <summary>
        /// Markers are tested in the order PlcM, PlcD, MacroVal, DeviceDefStart, DeviceDefEnd, so a
        /// line holding two of them is classified by whichever comes first in that list. Pos
        /// receives the marker's index in the line, or -1 when there is none.
        /// </summary>
        private eReplaceSpecialWord SearchSpecialWord(string LineIn, out int Pos)
        {
            eReplaceSpecialWord Ans = eReplaceSpecialWord.None;

            int pos = LineIn.IndexOf(@"%PlcM%");
            if (pos >= 0)
            {
                Ans = eReplaceSpecialWord.PlcM;
            }
            else
            {
                pos = LineIn.IndexOf(@"%PlcD%");
                if (pos >= 0)
                {
                    Ans = eReplaceSpecialWord.PlcD;
                }
                else
                {
                    pos = LineIn.IndexOf(@"%MacroVal%");
                    if (pos >= 0)
                    {
                        Ans = eReplaceSpecialWord.MacroVal;
                    }
                    else
                    {
                        pos = LineIn.IndexOf(@"%DeviceDefStart%");
                        if (pos >= 0)
                        {
                            Ans = eReplaceSpecialWord.DeviceDefStart;
                        }
                        else
                        {
                            pos = LineIn.IndexOf(@"%DeviceDefEnd%");
                            if (pos >= 0)
                            {
                                Ans = eReplaceSpecialWord.DeviceDefEnd;
                            }
                        }
                    }
                }
            }

            if (Ans == eReplaceSpecialWord.None)
            {
                Pos = -1;
            }
            else
            {
                Pos = pos;
            }

            return Ans;
        }
        /// <summary>
        /// Emits one copy of the template line per true flag, in index order, with %PlcM% replaced
        /// by a DataItem element. If no flag is set, the line disappears from the output. Other
        /// placeholders on the same line are not substituted.
        /// </summary>
        private void ReplacePlcM(System.IO.StreamWriter Sw, string LineIn)
        {
            for (int i = 0; i < CmnObjs.FILES_Settings.Items.Plc_MRelayList.Length; i++)
            {
                if (CmnObjs.FILES_Settings.Items.Plc_MRelayList[i] == true)
                {
                    string strId = DataItemTemplate.Replace("?", IdPrefix + "_plc_m" + i.ToString("0000"));
                    strId = strId.Replace("*", "plc_m" + i.ToString("0000"));
                    string strLineOut = LineIn.Replace("%PlcM%", strId);
                    Sw.WriteLine(strLineOut);
                }
            }
        }
        /// <summary>
        /// Works like ReplacePlcM over the D register flags, giving ids such as prefix_plc_d0007
        /// for register 7.
        /// </summary>
        private void ReplacePlcD(System.IO.StreamWriter Sw, string LineIn)
        {
            for (int i = 0; i < CmnObjs.FILES_Settings.Items.Plc_DRegisterList.Length; i++)
            {
                if (CmnObjs.FILES_Settings.Items.Plc_DRegisterList[i] == true)
                {
                    string strId = DataItemTemplate.Replace("?", IdPrefix + "_plc_d" + i.ToString("0000"));
                    strId = strId.Replace("*", "plc_d" + i.ToString("0000"));
                    string strLineOut = LineIn.Replace("%PlcD%", strId);
                    Sw.WriteLine(strLineOut);
                }
            }
        }
        /// <summary>
        /// Flag index i stands for macro 500+i, so index 0 yields id prefix_macro_500 and name
        /// macro_500. This matches the C500 to C999 rows the macro reader uses.
        /// </summary>
        private void ReplaceMacroVal(System.IO.StreamWriter Sw, string LineIn)
        {
            for (int i = 0; i < CmnObjs.FILES_Settings.Items.MacroList.Length; i++)
            {
                if (CmnObjs.FILES_Settings.Items.MacroList[i] == true)
                {
                    string data = DataItemTemplate;
                    string strId = data.Replace("?", IdPrefix + "_macro_" + (500 + i).ToString("000"));
                    strId = strId.Replace("*", "macro_" + (500 + i).ToString("000"));
                    string strLineOut = LineIn.Replace("%MacroVal%", strId);
                    Sw.WriteLine(strLineOut);
                }
            }
        }
        /// <summary>
        /// Substitutes the device and unit placeholders in turn; a placeholder that is absent
        /// leaves the line unchanged.
        /// </summary>
        private string Replace(string LineIn)
        {
            string Ans = LineIn.Replace("%DevId%", DevId);
            Ans = Ans.Replace("%DevName%", DevName);
            Ans = Ans.Replace("%DevUuid%", DevUuid);
            Ans = Ans.Replace("%IdPrefix%", IdPrefix);
            Ans = Ans.Replace("%LinearNativeUnits%", LinearNativeUnitsStr);
            Ans = Ans.Replace("%LinearUnits%", LinearUnitsStr);
            Ans = Ans.Replace("%NativeUnits3D%", NativeUnits3DStr);
            Ans = Ans.Replace("%Units3D%", Units3DStr);
            return Ans;
        }
    }
}
