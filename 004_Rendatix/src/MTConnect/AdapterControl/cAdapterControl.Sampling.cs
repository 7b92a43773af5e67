/*
 * Publishes CNC readings to an MTConnect adapter by running one background sample pass per
 * StartNcDataSample call. The pass asks DCOL_DataCollector to connect and receive, copies its
 * fields into the adapter's data items as text, sends the changes, then disconnects. If any step
 * fails, availability is set to UNAVAILABLE instead. Runnig is set true when a pass is started and
 * cleared by the pass itself when it ends. Every pass reports its result object through
 * AdapterConfig.TaskNotify. StopNcDataSample cancels the pass and waits for it to finish.
 */
using System;

namespace Rendatix.MtConnect.AdapterControl
{
    public partial class cAdapterControl
    {
        #region メンバ変数

        /// <summary>
        /// Groups the three work-counter texts: the current count, the target and the count still
        /// to make.
        /// </summary>
        public struct stWkCounterPack
        {
            public string part_count_all;
            public string part_count_target;
            public string part_count_remaining;

            public stWkCounterPack(string part_count_all, string part_count_target, string part_count_remaining)
            {
                this.part_count_all = part_count_all;
                this.part_count_target = part_count_target;
                this.part_count_remaining = part_count_remaining;
            }
        }

        #endregion // ----------------------------------------------
        #region パブリック処理

        public void Start()
        {
            // The port must be set before Start for the adapter to listen on the configured agent
            // port.
            Adapter.Port = AdapterConfig.AgentPort;
            Adapter.Start();
        }

        public void Stop()
        {
            try
            {
                Adapter.Stop();
            }
            catch
            {
            }
        }

        public void StartNcDataSample()
        {
            // Runnig is raised before the task starts so a caller sees the pass as running at
            // once; NcSampleTask clears it in its finally block.
            Runnig = true;
            TaskCTS = new System.Threading.CancellationTokenSource();
            TaskExec = new System.Threading.Tasks.Task(NcSampleTask, TaskCTS.Token);
            TaskExec.Start();
        }

        public void StopNcDataSample()
        {
            TaskCTS.Cancel();
            try
            {
                // If cancellation lands before the task has begun, Wait throws; that exception is
                // swallowed, so Runnig is still reset afterwards.
                TaskExec.Wait();
            }
            catch
            {
            }
            Runnig = false;
        }

        #endregion // ----------------------------------------------

        #region プライベート処理

        /// <summary>
        /// Runs one sample pass: connect, read, publish, disconnect. Any step that fails marks the
        /// device UNAVAILABLE instead of publishing partial data and disconnects, and the finally
        /// block always reports the result to TaskNotify.
        /// </summary>
        private void NcSampleTask()
        {
            // On a Connect or Receive failure, Result keeps that call's failure result, and that
            // is what gets reported; an adapter failure replaces it with AdapterError.
            Common.cCMN_NcSamplingResult Result = new Common.cCMN_NcSamplingResult();
            try
            {
                // 接続、取得、サーバー更新
                Result = DCOL_DataCollector.Connect();
                if (Result.SummaryResult != Common.cCMN_NcSamplingResult.eSummaryResult.OK)
                {
                    throw new Exception();
                }

                Result = DCOL_DataCollector.Receive();
                if (Result.SummaryResult != Common.cCMN_NcSamplingResult.eSummaryResult.OK)
                {
                    throw new Exception();
                }

                // Reaching here requires both Connect and Receive to have returned OK.
                if (!AdapterUpdate())
                {
                    Result = new Common.cCMN_NcSamplingResult(Common.cCMN_NcSamplingResult.eSummaryResult.AdapterError, string.Empty, Rendatix.BCommLib.Result.OK, 0);
                    throw new Exception();
                }

                // 切断
                DCOL_DataCollector.Disconnect();

            }
            catch
            {
                AdapterUnavailable();
                DCOL_DataCollector.Disconnect();
            }
            finally
            {
                // 通知
                Result.NcArrayListIdx = AdapterConfig.NcArrayListIdx;
                Result.NcListViewIdx = AdapterConfig.NcListViewIdx;
                Runnig = false;
                RunnigEndDateTime = DateTime.Now;
                AdapterConfig.TaskNotify(Result);
            }
        }

        private bool AdapterUnavailable()
        {
            // Returns false when setting or sending the UNAVAILABLE state throws.
            bool RetVal = true;
            try
            {
                EvtAvail.Value = "UNAVAILABLE";
                Adapter.SendChanged(null);

            }
            catch
            {
                RetVal = false;
            }
            return RetVal;
        }

        private bool AdapterUpdate()
        {
            bool RetVal = true;
            try
            {
                // Begin opens the batch of item changes that SendChanged at the end sends out
                // together.
                Adapter.Begin();
                SmpPathFeedrate.Value = FormatPathFeedrate();
                SmpPathPosition.Value = FormatPathPositionActual();

                //追加方
                EvtAvail.Value = "AVAILABLE";
                EvtExecution.Value = FormatEvtExecution();
                EvtControllerMode.Value = FormatControllerMode();

                string all;
                string target;
                string remaining;
                for (int i = 0; i < EvtWkCounterNames.Length; i++)
                {
                    FormatWkCounter(i, out all, out target, out remaining);
                    EvtWkCounterAllArray[i].Value = all;
                    EvtWkCounterTargetArray[i].Value = target;
                    EvtWkCounterRemainArray[i].Value = remaining;
                }
                for (int i = 0; i < EvtHistryNames.Length; i++)
                {
                    EvtHistoryArray[i].Value = FormatHistry(i);
                }
                for (int i = 0; i < EvtAlarmArray.Length; i++)
                {
                    EvtAlarmArray[i].Value = CmnObjs.FILES_AlarmDef.GetAlarmMsg(DCOL_DataCollector.ALARM_CurrentArray[i]);
                }
                // j counts only the enabled entries, so the target arrays are packed; for example,
                // MacroList {true,false,true} fills EvtMacroArray[0] with macro 0 and
                // EvtMacroArray[1] with macro 2. Each target array must therefore hold at least as
                // many items as there are true entries.
                int j = 0;
                for (int i = 0; i < CmnObjs.FILES_Settings.Items.MacroList.Length; i++)
                {
                    if (CmnObjs.FILES_Settings.Items.MacroList[i])
                    {
                        EvtMacroArray[j].Value = FormatMacro(i);
                        j++;
                    }
                }
                j = 0;
                for (int i = 0; i < CmnObjs.FILES_Settings.Items.Plc_MRelayList.Length; i++)
                {
                    if (CmnObjs.FILES_Settings.Items.Plc_MRelayList[i])
                    {
                        EvtPlcMrelayArray[j].Value = FormatPlcMrelay(i);
                        j++;
                    }
                }
                j = 0;
                for (int i = 0; i < CmnObjs.FILES_Settings.Items.Plc_DRegisterList.Length; i++)
                {
                    if (CmnObjs.FILES_Settings.Items.Plc_DRegisterList[i])
                    {
                        EvtPlcDregisterArray[j].Value = FormatPlcDregister(i);
                        j++;
                    }
                }

                Adapter.SendChanged(null);
            }
            catch
            {
                // Any exception here, such as an index past the end of a target array, makes
                // NcSampleTask report AdapterError.
                RetVal = false;
            }
            return RetVal;
        }

        // ----------------------------------------------
        #region ラッパー
        private string FormatPathFeedrate()
        {
            string RetVal = string.Empty;

            RetVal = DCOL_DataCollector.PDSP_Feedrate.ToString();

            return RetVal;
        }

        private string FormatPathPositionActual()
        {
            string RetVal = string.Empty;

            // Joins the trimmed X, Y and Z absolute positions with spaces, each followed by one
            // space, giving "X Y Z ".
            RetVal = DCOL_DataCollector.PDSP_AbsPos.X.TrimEnd() + " ";
            RetVal += DCOL_DataCollector.PDSP_AbsPos.Y.TrimEnd() + " ";
            RetVal += DCOL_DataCollector.PDSP_AbsPos.Z.TrimEnd() + " ";
            return RetVal;
        }

        private string FormatEvtExecution()
        {
            string RetVal = "UNKNOWN";
            // The branches are tested in order and the first match wins; a state matching none of
            // them stays UNKNOWN.
            if (DCOL_DataCollector.IO_MEMOK == 1 && DCOL_DataCollector.IO_AUTO == 0)
            {
                RetVal = "READY";
            }
            else if (DCOL_DataCollector.IO_MEMMOD == 1 && DCOL_DataCollector.IO_STL == 1)
            {
                //実行中
                RetVal = "ACTIVE";
            }
            else if (DCOL_DataCollector.IO_AUTO == 1 && DCOL_DataCollector.IO_MEMMOD == 0)
            {
                RetVal = "INTERRUPTED";
            }
            else if (DCOL_DataCollector.IO_AUTO == 1 && DCOL_DataCollector.IO_STL == 0)
            {
                bool ev = true;
                // Within the auto-without-start-lamp state, an alarm level 1 or 2 bit or the alarm
                // bit gives STOPPED before any of the program-stop checks is tried.
                if (ev && (DCOL_DataCollector.IO_ALMLV1 == 1 || DCOL_DataCollector.IO_ALMLV2 == 1) || DCOL_DataCollector.IO_ALM == 1)
                {
                    RetVal = "STOPPED";
                }
                else if (DCOL_DataCollector.PLC_BX181 == 1)
                {
                    RetVal = "OPTIONAL_STOP";
                }
                else if (DCOL_DataCollector.IO_M00 == 1)
                {
                    RetVal = "PROGRAM_STOPPED";
                }
                else if (DCOL_DataCollector.IO_M30_1 == 1 || DCOL_DataCollector.IO_M30_2 == 1)
                {
                    RetVal = "PROGRAM_COMPLETED";
                }
                else
                {
                    // Auto mode with the start lamp off and no alarm, optional stop, M00 or M30
                    // signal is read as a feed hold.
                    RetVal = "FEED_HOLD";
                }
            }
            return RetVal;
        }

        private string FormatControllerMode()
        {
            return DCOL_DataCollector.PANAL_Mode.ToString();
        }

        private void FormatWkCounter(int counterIdx, out string all, out string target, out string remain)
        {
            Common.cCMN_WorkCounter Wk = DCOL_DataCollector.WKCNTR_WorkCounterAllay[counterIdx];
            all = Wk.Current.ToString();
            target = Wk.Finsh.ToString();
            // Remaining is clamped at zero: for example, Finsh 100 and Current 30 give "70", while
            // Finsh 5 and Current 8 give "0".
            if (Wk.Finsh < Wk.Current)
            {
                remain = "0";
            }
            else
            {
                remain = (Wk.Finsh - Wk.Current).ToString();
            }
        }

        private string FormatHistry(int histIdx)
        {
            string RetVal;
            Common.cCMN_MachineStatus hist = DCOL_DataCollector.PRD3_MachineStatusHistAllay[histIdx];
            // Disabled history slots publish an empty string; enabled ones publish date, status
            // code, NcConv, error-or-number and folder, joined by spaces.
            if (hist.Enable)
            {
                RetVal = hist.Date.ToString() + " ";
                RetVal += hist.StatusCode.ToString() + " ";
                RetVal += hist.NcConv.ToString() + " ";
                RetVal += hist.ErrOrNumber + " ";
                RetVal += hist.Folder;
            }
            else
            {
                RetVal = "";
            }
            return RetVal;
        }

        private string FormatMacro(int macroIdx)
        {
            string RetVal;
            Common.cCMN_MacroValue mv = DCOL_DataCollector.MCRS_ValuesAllay[macroIdx];
            // A macro flagged Null publishes an empty string rather than its stored value.
            if (mv.Null)
            {
                RetVal = "";
            }
            else
            {
                RetVal = mv.Value.ToString();
            }
            return RetVal;
        }

        private string FormatPlcMrelay(int relayNum)
        {
            string RetVal;
            // Each word of PLC_MrelayArray holds 16 relays: relay 37 lies in word 37 >> 4 = 2 at
            // bit 37 & 15 = 5, giving mask 32.
            int wordIdx = relayNum >> 4;
            int bit = 1 << (relayNum & 0xf);
            if ((DCOL_DataCollector.PLC_MrelayArray[wordIdx] & bit) != 0)
            {
                RetVal = "1";
            }
            else
            {
                RetVal = "0";
            }
            return RetVal;
        }

        private string FormatPlcDregister(int registerNum)
        {
            return DCOL_DataCollector.PLC_DregisterAllay[registerNum].ToString();
        }
        #endregion // ラッパー
        #endregion // プライベート処理
    }
}
