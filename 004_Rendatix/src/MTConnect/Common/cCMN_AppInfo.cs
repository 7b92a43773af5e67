/*
 * Builds the application's folder and file paths from the running executable's location, plus an
 * MTConnect root that defaults to a fixed drive path. The constructor fills every field.
 * SetRunMode can then repoint the resource folders. SetMtConnectFolder re-derives everything that
 * hangs off the MTConnect root. Configuration, alarm definition and the base agent files stay
 * beside the executable, while the settings file follows the MTConnect root.
 */
namespace Rendatix.MtConnect.Common
{
    public class cCMN_AppInfo
    {
        public string AppExecName;  //AppNameを翻訳したもの
        public string AppExecFolder;   //アプリ自身の実行フォルダ
        public string AgentExecFolder;  //AgentExe実行フォルダ

        //フォルダ
        public string PictSymFolder;      //シンボル格納フォルダ
        public string ImageFolder;        //イメージ格納フォルダ
        public string MtConnectFolder;       //MtConnectインストール先ディレクトリ
        public string MtConnectAgentFolder;       //Agentディレクトリ
        public string MtConnectTempFolder;       //Tempディレクトリ

        //ファイル (アプリケーションのファイル名と設定保存ファイルなどのファイル名)
        public string FILES_Configuration_FN;
        public string FILES_AlarmDef_FN;
        public string FILES_Settings_FN;
        public string FILES_BaseAgentCfg_FN;
        public string FILES_BaseRendatixXml_FN;


        /// <summary>
        /// Every path is derived from Application.ExecutablePath; for an executable at
        /// C:\App\Foo.exe, AppExecName is Foo, AppExecFolder is C:\App and the configuration file
        /// becomes C:\App\Foo.configs.
        /// </summary>
        public cCMN_AppInfo()
        {
            this.AppExecName = System.IO.Path.GetFileNameWithoutExtension(System.Windows.Forms.Application.ExecutablePath);
            this.AppExecFolder = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            this.AgentExecFolder = System.IO.Path.Combine(AppExecFolder, "Agent");
            this.PictSymFolder = System.IO.Path.Combine(AppExecFolder, "Resources", "Symbol");
            this.ImageFolder = System.IO.Path.Combine(AppExecFolder, "Resources\\Image");
            // The agent folder, temp folder and settings file below are all built from this root,
            // so a later change must go through SetMtConnectFolder to keep them in step.
            this.MtConnectFolder = @"C:\PririRio";
            this.MtConnectAgentFolder = System.IO.Path.Combine(MtConnectFolder, @"AGENT");
            this.MtConnectTempFolder = System.IO.Path.Combine(MtConnectFolder, @"TEMP");
            this.AppExecName = System.IO.Path.GetFileNameWithoutExtension(System.Windows.Forms.Application.ExecutablePath);
            this.FILES_Configuration_FN = System.IO.Path.Combine(AppExecFolder, this.AppExecName + ".configs");
            this.FILES_AlarmDef_FN      = System.IO.Path.Combine(AppExecFolder, @"alarmdef.csv");
            // Named after the executable but stored under the MTConnect root, e.g.
            // <MtConnectFolder>\Foo.settings.
            this.FILES_Settings_FN      = System.IO.Path.Combine(this.MtConnectFolder, this.AppExecName + ".settings");
            this.FILES_BaseAgentCfg_FN   = System.IO.Path.Combine(AppExecFolder, @"base_agent.cfg");
            this.FILES_BaseRendatixXml_FN = System.IO.Path.Combine(AppExecFolder, "base_rendatix.xml");
        }

        //application の運用モードに応じて各種環境情報を更新する
        public void SetRunMode(eCMN_RunMode mode)
        {
            // Only Debug changes anything; every other mode keeps the constructor's paths. Debug
            // looks two folders above the executable folder for Resources.
            switch (mode)
            {
                case eCMN_RunMode.Debug:
                    this.PictSymFolder = System.IO.Path.Combine(AppExecFolder, @"..\..\Resources\symbol");
                    this.ImageFolder = System.IO.Path.Combine(AppExecFolder, @"..\..\Resources\Image");
                    break;
            }
        }

        /// <summary>
        /// Recomputes the agent folder, temp folder and settings file from the new root; assigning
        /// MtConnectFolder directly would leave them pointing at the old one. A null Folder makes
        /// Path.Combine throw ArgumentNullException after MtConnectFolder has already been set.
        /// </summary>
        public void SetMtConnectFolder(string Folder)
        {
            this.MtConnectFolder = Folder;
            MtConnectAgentFolder = System.IO.Path.Combine(MtConnectFolder, @"AGENT");
            MtConnectTempFolder = System.IO.Path.Combine(MtConnectFolder, @"TEMP");
            FILES_Settings_FN = System.IO.Path.Combine(this.MtConnectFolder, this.AppExecName + ".settings");
        }
 
    }
}
