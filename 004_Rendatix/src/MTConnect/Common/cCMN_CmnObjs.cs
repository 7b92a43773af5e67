/*
 * Holds the shared application objects: version, title, language, core count, path info, input
 * helpers and the configuration, settings and alarm definition file objects, all created in the
 * constructor. cCMN_DataItemInfo keeps a reference back to this container and counts how many
 * entries are enabled in the three boolean lists of the settings items. Its counts stay at zero
 * until CheckCount is called.
 */
using System;
using System.Reflection;

namespace Rendatix.MtConnect.Common
{
    public class cCMN_CmnObjs
    {
        public string AppTitle = "Sample MTConnect";
        public string AppVers;
        public int CpuCoreCount;
        public eCMN_Language Language = eCMN_Language.Japanese;

        public cCMN_AppInfo AppInfo;
        public string WorkingFolderName;
        public cCMN_CharString CharString;
        public cCMN_CheckInput CheckInput;
        public Files.cFILES_Configuration FILES_Configuration;
        public Files.cFILES_Settings FILES_Settings;
        public Files.cFILES_AlarmDef FILES_AlarmDef;
        public cCMN_DataItemInfo DataItemInfo;

        //constractor
        public cCMN_CmnObjs()
        {
            //アプリバージョン情報取得
            Assembly myself = Assembly.GetExecutingAssembly();
            Version ver = myself.GetName().Version; 
            AppVers = string.Format("{0}.{1}.{2}" , ver.Major , ver.Minor , ver.Build);

            this.AppTitle = "Sample MTConnect";
            this.AppInfo = new cCMN_AppInfo();
            this.CharString = new cCMN_CharString();
            this.CheckInput = new cCMN_CheckInput();
            this.FILES_Configuration = new Files.cFILES_Configuration();
            this.FILES_Settings = new Files.cFILES_Settings();
            this.FILES_AlarmDef = new Files.cFILES_AlarmDef();
            // Created after FILES_Settings and handed this container, so CheckCount can reach the
            // settings through it.
            this.DataItemInfo = new cCMN_DataItemInfo(this);
            // Counts logical processors as reported by the runtime.
            this.CpuCoreCount = System.Environment.ProcessorCount;
        }

    }

    //Data Item の使用個数情報
    public class cCMN_DataItemInfo
    {
        /// <summary>
        /// Kept as a reference rather than a snapshot, so each CheckCount reads whatever settings
        /// the container holds at that moment.
        /// </summary>
        private cCMN_CmnObjs CmnObjs;
        public int Plc_MRelay_EnableCount;
        public int Plc_DRegister_EnableCount;
        public int Macro_EnableCount;

        public cCMN_DataItemInfo(cCMN_CmnObjs CmnObjs)
        {
            this.CmnObjs = CmnObjs;
            //最終結果
            Plc_MRelay_EnableCount = 0;
            Plc_DRegister_EnableCount = 0;
            Macro_EnableCount = 0;
        }

        //各数チェック
        public void CheckCount()
        {
            //有効無効分け
            Plc_MRelay_EnableCount = 0;
            // Each counter is reset before its loop so repeated calls recount instead of
            // accumulating; a list of true, false, true gives 2.
            foreach (var bl in CmnObjs.FILES_Settings.Items.Plc_MRelayList)
            {
                if (bl) { Plc_MRelay_EnableCount++; }
            }
            Plc_DRegister_EnableCount = 0;
            foreach (var bl in CmnObjs.FILES_Settings.Items.Plc_DRegisterList)
            {
                if (bl) { Plc_DRegister_EnableCount++; }
            }
            Macro_EnableCount = 0;
            foreach (var bl in CmnObjs.FILES_Settings.Items.MacroList)
            {
                if (bl) { Macro_EnableCount++; }
            }
        }

    }

}
