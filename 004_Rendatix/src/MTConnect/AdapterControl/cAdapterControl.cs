/*
 * Holds the shared state of the adapter controller: a cancellation source and task for background
 * work, a running flag with an end time, the data collector and its settings, the adapter
 * configuration, and the MTConnect events, samples and messages it holds.
 */
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.DataCollector;
using MTConnect;
using System;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;

namespace Rendatix.MtConnect.AdapterControl
{
    public partial class cAdapterControl
    {
        private cCMN_CmnObjs CmnObjs;

        /// <summary>
        /// Created along with the object, so a token exists before any task starts; once cancelled,
        /// a CancellationTokenSource cannot be reset.
        /// </summary>
        private CancellationTokenSource TaskCTS = new CancellationTokenSource();

        private Task TaskExec;

        public bool Runnig;

        /// <summary>
        /// Holds the construction time until it is assigned.
        /// </summary>
        public DateTime RunnigEndDateTime = DateTime.Now;

        private cDCOL_DataCollector DCOL_DataCollector;

        private cDCOL_DataCollector.cConfig DCOL_DataCollectorConfig;

        public cAdapterControlConfig AdapterConfig; //Connect.xml ファイルを読みこむクラスを読み込み

        //＊＊＊＊＊ここから アダプタ定義オブジェクト＊＊＊＊＊

        //アダプタオブジェクトや変数の定義 DataItem を追加した場合下記に追記

        private Event EvtAvail;

        private Sample SmpPathFeedrate;

        private Sample SmpPathPosition;

        private Event EvtControllerMode;

        private Event EvtExecution;

        /// <summary>
        /// Like the other array fields, this starts as null.
        /// </summary>
        private Event[] EvtWkCounterAllArray; //トータル加工数

        private Event[] EvtWkCounterTargetArray; //目標

        private Event[] EvtWkCounterRemainArray; //残り

        private Message[] EvtHistoryArray; //アラーム履歴

        private Message[] EvtAlarmArray; //アラームレポート

        private Event[] EvtMacroArray; //マクロ変数

        private Event[] EvtPlcMrelayArray; //PLCのＭリレー

        private Event[] EvtPlcDregisterArray; // PLCのＤレジスター

        //＊＊＊＊＊ここまで アダプタ定義オブジェクト＊＊＊＊＊
    }
}
