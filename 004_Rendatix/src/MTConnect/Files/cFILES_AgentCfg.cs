/*
 * Builds an MTConnect agent configuration file by copying a template line by line and replacing
 * %Name% placeholders with values kept in the fields. CreateType1 stores every placeholder value,
 * writes each template line through Replace, and drops the lines that carry the adapter start and
 * end markers. CreateType2 stores only the paths and agent port and writes ordinary lines through
 * Replace. It buffers the lines between %AdapterDefStart% and %AdapterDefEnd% in memory, and at
 * the end marker CreateAdapterDef writes one copy of that block for each enabled NC entry. Both
 * methods close their streams and return false if the template cannot be opened or any line
 * throws.
 */
using System;
using System.IO;       // usingを追加
using System.Text;     // usingを追加
using System.Collections;
using System.Windows.Forms ;

namespace Rendatix.MtConnect.Files
{
    /// <summary>
    ///     Mtconnect Agent 起動情報のファイル操作クラス
    /// </summary>
    public class cFILES_AgentCfg
    {
        /// <summary>
        /// Placeholder values read by Replace; each Create method sets them before its copy loop,
        /// so they hold whatever the most recent call on this instance stored.
        /// </summary>
        private string      BaseFilePath;
        private string      OutFilePath;
        private string      DevXmlPath;
        private string      AgentPottNum;
        private string      LoggerPath;
        private string      DevId;
        private string      HostIpAddress;
        private string      HostPortNum;

        /// <summary>
        /// Kind of a template line: None for ordinary text, or which adapter block marker it holds,
        /// as decided by SearchSpecialWord.
        /// </summary>
        private enum eReplaceSpecialWord
        {
            None = 0,
            AdapterDefStart,
            AdapterDefEnd,
        }

        /// <summary>Agent_cfg.xmlの出力処理1. クライアント情報なし</summary>
        /// <param name="BaseFilePath">Agent_cfg.xml ベースファイル パス</param>
        /// <param name="OutFilePath">Agent_cfg.xml 出力ファイル パス</param>
        /// <param name="DevXmlPath">Device.xml パス</param>
        /// <param name="AgentPottNum">Agent 待ち受けポート番号</param>
        /// <param name="DevId">Device ID</param>
        /// <param name="HostIpAddress">Client 待ち受けIPアドレス</param>
        /// <param name="HostPortNum">Client 待ち受けポート番号</param>
        /// <returns></returns>
        public bool CreateType1(string BaseFilePath, string OutFilePath, string DevXmlPath, string AgentPottNum, string LoggerPath,
                                                         string DevId, string HostIpAddress, string HostPortNum)
        {
            // sts stays true unless opening a stream or handling some line throws.
            bool        sts = true;
            StreamReader Reader = null;
            StreamWriter Writer = null;
            string      OneLine;
            int         bk; 
            eReplaceSpecialWord eSpecialWord;

            this.BaseFilePath   = BaseFilePath;
            this.OutFilePath    = OutFilePath;
            // Backslashes become forward slashes, so C:\agent\Devices.xml is written as
            // C:/agent/Devices.xml; LoggerPath is treated the same way.
            this.DevXmlPath     = DevXmlPath.Replace("\\", "/");
            this.AgentPottNum   = AgentPottNum;
            this.LoggerPath     = LoggerPath.Replace("\\", "/");
            this.DevId          = DevId;
            this.HostIpAddress  = HostIpAddress ;
            this.HostPortNum    = HostPortNum;

            try
            {
                // ベースファイル 読み込み
                Reader = new StreamReader(BaseFilePath, System.Text.Encoding.UTF8);

                // 出力ファイルのオープン
                Writer = new StreamWriter(OutFilePath, false, new UTF8Encoding(false));

                // errflag stops the copy at the first line that throws; lines already written stay
                // in the output file, which the finally block still closes.
                bool errflag = false;
                // Peek returns -1 at end of stream, so the loop runs once per template line.
                while ((Reader.Peek() >= 0) && (errflag == false))
                {
                    try
                    {
                        OneLine = Reader.ReadLine();
                        eSpecialWord = SearchSpecialWord(OneLine, out bk);

                        // Marker lines are skipped entirely, so in this variant the block between
                        // the markers is written once, as ordinary lines with the host address and
                        // port filled in.
                        if (eSpecialWord == eReplaceSpecialWord.None)
                        { // 指定文字以外の行
                            string NewLine = Replace(OneLine);
                            Writer.WriteLine(NewLine);
                        }
                    }
                    catch
                    {
                        errflag = true;
                    }
                }

                if (errflag)
                {
                    sts = false;
                }

            }
            catch
            {
                sts = false;
            }
            finally
            {
                // Closing the writer flushes what was written, so a failed run can leave a partial
                // output file.
                if (Reader != null) Reader.Close();
                if (Writer != null) Writer.Close();
            }

            return sts;
        }

        /// <summary>Agent_cfg.xmlの出力処理2. クライアント情報あり</summary>
        /// <param name="NcInfoArrayList">NC情報リスト</param>
        /// <param name="BaseFilePath">Agent_cfg.xml ベースファイル パス</param>
        /// <param name="OutFilePath">Agent_cfg.xml 出力ファイル パス</param>
        /// <param name="DevXmlPath">Device.xml パス</param>
        /// <param name="AgentPottNum">Agent 待ち受けポート番号</param>
        /// <param name="adapter_port">Adapter 先頭ポート番号</param>
        /// <returns></returns>
        public bool CreateType2(ArrayList NcInfoArrayList, string BaseFilePath, string OutFilePath, string DevXmlPath, 
                                string AgentPottNum, string LoggerPath, int adapter_port)
        {
            bool        sts = true;
            StreamReader    Reader      = null;
            StreamWriter    Writer      = null;
            StreamWriter    AdapterW    = null;
            // Holds the raw adapter block from between the markers; CreateAdapterDef reads it
            // again for each enabled NC entry.
            MemoryStream    AdapterMs   = new MemoryStream();
            string          OneLine;
            int             bk;
            eReplaceSpecialWord eSpecialWord;

            // Only the paths and agent port are set here; DevId, HostIpAddress and HostPortNum
            // keep what an earlier CreateType1 call on this instance stored (null on a new
            // instance, which String.Replace treats as removing the placeholder), and Replace uses
            // them outside the adapter block.
            this.BaseFilePath = BaseFilePath;
            this.OutFilePath = OutFilePath;
            this.DevXmlPath = DevXmlPath.Replace("\\", "/");
            this.AgentPottNum = AgentPottNum;
            this.LoggerPath = LoggerPath.Replace("\\", "/");

            try
            {
                // Adapterメモリストリーム出力オブジェクト作成
                AdapterW = new StreamWriter(AdapterMs, Encoding.UTF8);

                // ベースファイル 読み込み
                Reader = new StreamReader(BaseFilePath, System.Text.Encoding.UTF8);

                // 出力ファイルのオープン  Addressあり
                Writer = new StreamWriter(OutFilePath, false, new UTF8Encoding(false));

                // True between the start and end markers; lines read while it is set go to
                // AdapterW unchanged instead of through Replace.
                bool AdapterPart = false;
                bool errflag = false;
                while ((Reader.Peek() >= 0) && (errflag == false))
                {
                    try
                    {
                        OneLine = Reader.ReadLine();
                        eSpecialWord = SearchSpecialWord(OneLine, out bk);

                        switch (eSpecialWord)
                        {
                            case eReplaceSpecialWord.None:
                                if (AdapterPart == false)
                                { // 指定文字以外の行 ファイル出力
                                    string NewLine = Replace(OneLine);
                                    Writer.WriteLine(NewLine);
                                }
                                else
                                { // Adapterブロックの行 メモリストリームに保管
                                    // Stored without substitution so that CreateAdapterDef can
                                    // fill %DevId%, %HostIpAddress% and %HostPortNum% differently
                                    // for each NC entry.
                                    AdapterW.WriteLine(OneLine);

                                }
                                break;

                            case eReplaceSpecialWord.AdapterDefStart:
                                // The marker line itself is not written.
                                AdapterPart = true;
                                break;

                            case eReplaceSpecialWord.AdapterDefEnd:
                                // Flush moves the writer's buffered text into AdapterMs before
                                // CreateAdapterDef rewinds and reads it; without it the memory
                                // stream could be empty or cut short.
                                AdapterW.Flush();
                                // The expanded blocks are written where the end marker stood, so
                                // their place in the output matches the template.
                                CreateAdapterDef(NcInfoArrayList, Writer, AdapterMs, adapter_port);
                                AdapterPart = false;
                                break;
                        }
                    }
                    catch
                    {
                        errflag = true;
                    }
                }

                if (errflag)
                {
                    sts = false;
                }

            }
            catch
            {
                sts = false;
            }
            finally
            {
                if (Reader != null)
                {
                    Reader.Close();
                }

                if (Writer != null)
                {
                    Writer.Close();
                }

                // Disposing AdapterW also closes AdapterMs, since a StreamWriter closes the stream
                // it wraps by default.
                if (AdapterW != null)
                {
                    AdapterW.Dispose();
                }

                if (AdapterMs != null)
                {
                    AdapterMs.Dispose();
                }
            }
            return sts;
        }

        // ================================================================= 
        /// <summary>Agent.cfgのAdapterブロック設定情報を出力します</summary>
        /// <param name="NcInfoArrayList">NC情報リスト</param>
        /// <param name="Writer">出力ファイルのバッファ</param>
        /// <param name="AdapterMs">Adapterブロック一時格納バッファ</param>
        // ================================================================= 
        private bool CreateAdapterDef(ArrayList NcInfoArrayList, StreamWriter Writer, MemoryStream AdapterMs,
                                                                    int adapter_port)
        {
            bool sts = true;

            for (int i = 0; i < NcInfoArrayList.Count; i++)
            {
                // Each element is cast to cFILES_Settings.cNcInfo; an element of another type
                // throws InvalidCastException out of this method, and CreateType2's per-line catch
                // then marks the run as failed.
                cFILES_Settings.cNcInfo info = (cFILES_Settings.cNcInfo)NcInfoArrayList[i];

                if (info.Enable)
                {
                    // Rewinding lets the same buffered block be read again for each enabled entry.
                    AdapterMs.Seek(0, SeekOrigin.Begin);
                    StreamReader AdapterR = new StreamReader(AdapterMs, System.Text.Encoding.UTF8);

                    bool errflag = false;
                    // errflag ends this entry's copy at its first failing line, while later
                    // entries are still processed.
                    while ((AdapterR.Peek() >= 0) && (errflag == false))
                    {
                        try
                        {
                            string OneLine = AdapterR.ReadLine();

                            string NewLine = ReplaceAdatpterDef(OneLine, info.Id, "127.0.0.1", adapter_port.ToString());
                            Writer.WriteLine(NewLine);
                        }
                        catch
                        {
                            errflag = true;
                            sts = false;
                        }
                    }
                }
                // The port advances for every entry, enabled or not, so an entry's port is the
                // first port plus its list index: with adapter_port 7878 and entries enabled,
                // disabled, enabled, the blocks get 7878 and 7880. adapter_port is a value
                // parameter, so the caller's number is unchanged.
                adapter_port++;
            }

            return sts;
        }


        // ================================================================= 
        /// <summary>対象行の特別行チェック</summary>
        /// <param name="LineIn">判定ローライン</param>
        /// <param name="Pos">置き換え行位置</param>
        /// <return>操作タイプ</return>
        // ================================================================= 
        private eReplaceSpecialWord SearchSpecialWord(string LineIn, out int Pos)
        {
            // The start marker is checked first, so a line with both markers counts as
            // AdapterDefStart. Pos is the marker's character index, or -1 for an ordinary line;
            // for example "  <!-- %AdapterDefEnd% -->" gives AdapterDefEnd with Pos 7.
            eReplaceSpecialWord sts = eReplaceSpecialWord.None;
            int pos;

            pos = LineIn.IndexOf("%AdapterDefStart%");
            if (pos >= 0)
            {
                sts = eReplaceSpecialWord.AdapterDefStart;
            }
            else
            {
                pos = LineIn.IndexOf("%AdapterDefEnd%");
                if (pos >= 0)
                {
                    sts = eReplaceSpecialWord.AdapterDefEnd;
                }
            }

            if (sts == eReplaceSpecialWord.None)
            {
                Pos = -1;
            }
            else
            {
                Pos = pos;
            }

            return sts;
        }

        // ================================================================= 
        /// <summary>Agent.cfgの置き換え操作</summary>
        /// <param name="LineIn">setting.ini status.in</param>
        // ================================================================= 
        private string Replace(string LineIn)
        {
            // Applies each substitution in turn to the same line, so one line may hold several
            // placeholders; marker text is removed rather than replaced. Placeholder names must
            // match exactly, including case and the %AgentPortNum% spelling.
            string LineOut = String.Empty;

            LineOut = LineIn.Replace("%DevXmlPath%", DevXmlPath);
            LineOut = LineOut.Replace("%AgentPortNum%", AgentPottNum);
            LineOut = LineOut.Replace("%LoggerPath%", LoggerPath);
            LineOut = LineOut.Replace("%DevId%", DevId);
            LineOut = LineOut.Replace("%AdapterDefStart%", "");
            LineOut = LineOut.Replace("%AdapterDefEnd%", "");

            // In CreateType1 these fill the single adapter block with the given client address and
            // port.
            LineOut = LineOut.Replace("%HostIpAddress%", HostIpAddress);
            LineOut = LineOut.Replace("%HostPortNum%", HostPortNum);

            return LineOut;
        }

        // ================================================================= 
        /// <summary>Agent.cfgのAdaptorブロックの置き換え操作</summary>
        /// <param name="LineIn">setting.ini status.in</param>
        // ================================================================= 
        private string ReplaceAdatpterDef(string LineIn, string DevId, string HostIpAddress, string HostPortNum)
        {
            // Uses its parameters, not the fields, so each NC entry's block gets its own Id,
            // address and port; for example Id M1 and port 7879 turn "%DevId% = %HostPortNum%"
            // into "M1 = 7879".
            string LineOut = String.Empty;

            LineOut = LineIn.Replace("%DevId%", DevId);
            LineOut = LineOut.Replace("%HostIpAddress%", HostIpAddress);
            LineOut = LineOut.Replace("%HostPortNum%", HostPortNum);

            return LineOut;
        }
    }
}
