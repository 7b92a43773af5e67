/*
 * Builds the MTConnect data items that one adapter instance publishes and registers each with its
 * adapter. Fixed name tables cover work counters, operating history, alarms, macro variables and
 * PLC M relays and D registers. The constructor stores the shared objects and configuration,
 * creates the NC data collector, then creates, registers and seeds each item. Macro and PLC items
 * exist only for entries flagged true in the settings lists, packed densely into arrays sized by
 * the matching enable counts.
 */
using System;
using System.Linq;
using System.Xml.Serialization;

using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.DataCollector;

namespace Rendatix.MtConnect.AdapterControl {
  public partial class cAdapterControl  {

  private MTConnect.Adapter Adapter = new MTConnect.Adapter(7878, false);

  /// <summary>
  /// Each pack holds the total, target and remaining names for one counter slot; the constructor
  /// reads all three at the same index.
  /// </summary>
  private stWkCounterPack[] EvtWkCounterNames = new stWkCounterPack[] {
    new stWkCounterPack("part_count_all_01", "part_count_target_01", "part_count_remaining_01"),
    new stWkCounterPack("part_count_all_02", "part_count_target_02", "part_count_remaining_02"),
    new stWkCounterPack("part_count_all_03", "part_count_target_03", "part_count_remaining_03"),
    new stWkCounterPack("part_count_all_04", "part_count_target_04", "part_count_remaining_04")
  };

  private string[] EvtHistryNames = new string[] {
    "history_01", "history_02", "history_03", "history_04", "history_05",
    "history_06", "history_07", "history_08", "history_09", "history_10"
  };

  private string[] EvtAlarmNames = new string[] {
    "alarm_01", "alarm_02", "alarm_03", "alarm_04", "alarm_05", "alarm_06",
    "alarm_07", "alarm_08", "alarm_09", "alarm_10", "alarm_11", "alarm_12",
    "alarm_13", "alarm_14", "alarm_15", "alarm_16", "alarm_17", "alarm_18"
  };

  // macro_500 ～ macro_999
  private string[] EvtMacroNames = Enumerable.Range(500, 500).Select(n => "macro_" + n.ToString()).ToArray();

  // plc_m0000 ～ plc_m8191
  private string[] EvtPlcMrelayNames = Enumerable.Range(0, 8192).Select(n => "plc_m" + n.ToString("D4")).ToArray();

  // plc_d0000 ～ plc_d2047
  private string[] EvtPlcDregisterNames = Enumerable.Range(0, 2048).Select(n => "plc_d" + n.ToString("D4")).ToArray();


  public cAdapterControl(cCMN_CmnObjs CmnObjs, cAdapterControlConfig AdapterConfig, int macro_db_num) {

    this.CmnObjs = CmnObjs;
    this.AdapterConfig = AdapterConfig;
    this.Runnig = false;

    // The TimeSpan's fifth argument is milliseconds, so an interval of 1000 places this timestamp
    // one second before construction.
    this.RunnigEndDateTime = (System.DateTime.Now - new System.TimeSpan(0, 0, 0, 0, CmnObjs.FILES_Settings.Items.System.NcSamplingMinInterval));

    // The collector takes this adapter's NC address and port and work folder, plus the timeout
    // from the shared configuration.
    this.DCOL_DataCollectorConfig = new cDCOL_DataCollector.cConfig(AdapterConfig.NcAddress, AdapterConfig.NctPort, CmnObjs.FILES_Configuration.Items.NcCommTimeout,
                                                                  AdapterConfig.WorkFolder);
    this.DCOL_DataCollector = new cDCOL_DataCollector(this.DCOL_DataCollectorConfig, macro_db_num);

    // データの参照先を作成
    this.EvtAvail = new MTConnect.Event("avail");
    this.Adapter.AddDataItem(this.EvtAvail);
    // Availability is set right after registration, so the item starts as UNAVAILABLE rather than
    // with no value.
    this.EvtAvail.Value = "UNAVAILABLE";

    this.SmpPathFeedrate = new MTConnect.Sample("path_feedrate");
    // The two samples and the execution and mode events get no initial value here, unlike the
    // counter, history and alarm items.
    this.Adapter.AddDataItem(this.SmpPathFeedrate);

    this.SmpPathPosition = new MTConnect.Sample("path_position_actual");
    this.Adapter.AddDataItem(this.SmpPathPosition);

    this.EvtExecution = new MTConnect.Event("execution");
    this.Adapter.AddDataItem(this.EvtExecution);

    this.EvtControllerMode = new MTConnect.Event("controller_mode");
    this.Adapter.AddDataItem(this.EvtControllerMode);

    // --- ワークカウンタ ---
    this.EvtWkCounterAllArray = new MTConnect.Event[EvtWkCounterNames.Length];
    // The three counter arrays run in parallel: index i in each belongs to the same counter slot.
    this.EvtWkCounterTargetArray = new MTConnect.Event[EvtWkCounterNames.Length];
    this.EvtWkCounterRemainArray = new MTConnect.Event[EvtWkCounterNames.Length];
    for (int i = 0; i < EvtWkCounterNames.Length; i++)
    {
      // part_count の処理
      this.EvtWkCounterAllArray[i] = new MTConnect.Event(this.EvtWkCounterNames[i].part_count_all);
      this.Adapter.AddDataItem(this.EvtWkCounterAllArray[i]);
      this.EvtWkCounterAllArray[i].Value = string.Empty;

      // part_count_target の処理
      this.EvtWkCounterTargetArray[i] = new MTConnect.Event(this.EvtWkCounterNames[i].part_count_target);
      this.Adapter.AddDataItem(this.EvtWkCounterTargetArray[i]);
      this.EvtWkCounterTargetArray[i].Value = string.Empty;

      // part_count_remaining の処理
      this.EvtWkCounterRemainArray[i] = new MTConnect.Event(this.EvtWkCounterNames[i].part_count_remaining);
      this.Adapter.AddDataItem(this.EvtWkCounterRemainArray[i]);
      this.EvtWkCounterRemainArray[i].Value = string.Empty;
    }

    // --- 稼働履歴 ---
    this.EvtHistoryArray = new MTConnect.Message[EvtHistryNames.Length];
    // History entries are registered as Message items rather than Event items.
    for (int i = 0; i < EvtHistryNames.Length; i++) 
    {
      this.EvtHistoryArray[i] = new MTConnect.Message(this.EvtHistryNames[i]);
      this.Adapter.AddDataItem(this.EvtHistoryArray[i]);
      this.EvtHistoryArray[i].Value = string.Empty;
    }

    // --- アラーム履歴 ---
    this.EvtAlarmArray = new MTConnect.Message[EvtAlarmNames.Length];
    for (int i = 0; i < EvtAlarmNames.Length; i++) {
      this.EvtAlarmArray[i] = new MTConnect.Message(this.EvtAlarmNames[i]);
      this.Adapter.AddDataItem(this.EvtAlarmArray[i]);
      this.EvtAlarmArray[i].Value = string.Empty;
    }

    // --- マクロ変数 ---
    if (CmnObjs.DataItemInfo.Macro_EnableCount > 0)
    {
      // The array length comes from Macro_EnableCount, so that count must equal the number of true
      // flags in MacroList: more true flags overrun the array, fewer leave null slots at its end.
      // When the count is zero, this constructor does not assign the array.
      this.EvtMacroArray = new MTConnect.Event[CmnObjs.DataItemInfo.Macro_EnableCount];
      int k = 0;
      // Flag index i selects EvtMacroNames[i], i.e. macro_(500+i), so MacroList may hold at most
      // 500 entries. Example: flags true at 0 and 3 give EvtMacroArray[0] = macro_500 and
      // EvtMacroArray[1] = macro_503.
      for (int i = 0; i < CmnObjs.FILES_Settings.Items.MacroList.Length; i++)
      {
        if (CmnObjs.FILES_Settings.Items.MacroList[i])
        {
          // k counts only the enabled entries and i walks the whole list, so the position in the
          // array differs from the macro number.
          this.EvtMacroArray[k] = new MTConnect.Event(this.EvtMacroNames[i]);
          this.Adapter.AddDataItem(this.EvtMacroArray[k]);
          this.EvtMacroArray[k].Value = string.Empty;
          k++;
        }
      }
    }

    // --- PLCデータ（Mリレー）---
    if (CmnObjs.DataItemInfo.Plc_MRelay_EnableCount > 0)
    {
      // The same packing rule applies: the number of true flags in Plc_MRelayList must equal
      // Plc_MRelay_EnableCount.
      this.EvtPlcMrelayArray = new MTConnect.Event[CmnObjs.DataItemInfo.Plc_MRelay_EnableCount];
      int k = 0;
      // Names are zero-padded to four digits, so flag index 12 maps to plc_m0012; the list may
      // hold at most 8192 entries.
      for (int i = 0; i < CmnObjs.FILES_Settings.Items.Plc_MRelayList.Length; i++)
      {
        if (CmnObjs.FILES_Settings.Items.Plc_MRelayList[i])
        {
          this.EvtPlcMrelayArray[k] = new MTConnect.Event(this.EvtPlcMrelayNames[i]);
          this.Adapter.AddDataItem(this.EvtPlcMrelayArray[k]);
          this.EvtPlcMrelayArray[k].Value = string.Empty;
          k++;
        }
      }
    }

    // --- PLCデータ（Dレジスタ）---
    if (CmnObjs.DataItemInfo.Plc_DRegister_EnableCount > 0)
    {
      // Plc_DRegister_EnableCount must likewise equal the number of true flags in
      // Plc_DRegisterList.
      this.EvtPlcDregisterArray = new MTConnect.Event[CmnObjs.DataItemInfo.Plc_DRegister_EnableCount];
      int k = 0;
      // Flag index 7 maps to plc_d0007; the list may hold at most 2048 entries.
      for (int i = 0; i < CmnObjs.FILES_Settings.Items.Plc_DRegisterList.Length; i++)
      {
        if (CmnObjs.FILES_Settings.Items.Plc_DRegisterList[i])
        {
          this.EvtPlcDregisterArray[k] = new MTConnect.Event(this.EvtPlcDregisterNames[i]);
          this.Adapter.AddDataItem(this.EvtPlcDregisterArray[k]);
          this.EvtPlcDregisterArray[k].Value = string.Empty;
          k++;
        }
      }
    }
  }
}
}
