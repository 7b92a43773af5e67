/*
 * Launches and stops an external MTConnect agent by running RunAgent.bat through cmd.exe in a
 * hidden window, with the agent.cfg path from AgentFolder as its argument. IsEnable records
 * whether a launch succeeded. Start does nothing while it is set, and Stop kills and disposes the
 * process that Start obtained. AllProcessClean kills every process named agent, whoever started
 * it.
 */
using System.IO;

using Rendatix.MtConnect.Common;

namespace Rendatix.MtConnect.AgentControl
{
    public class cAgentControl
    {
        #region メンバ変数
        private cCMN_CmnObjs CmnObjs;

        // 既に起動している MTConnect Agent にメッセージを送信するのは難しそう。
        // そのため、一度すべての MTConnect Agent を落として、新規起動する。
        private System.Diagnostics.Process AgentProc = null; // ただ、 Close した時に影響がでるかも。。
        public bool IsEnable;
        private string AgentFolder = string.Empty;
        private System.Diagnostics.ProcessStartInfo StartInfo;

        #endregion // メンバ変数

        public cAgentControl(Common.cCMN_CmnObjs CmnObjs, string AgentFolder)
        {
            this.CmnObjs = CmnObjs;
            this.AgentFolder = AgentFolder;
            this.StartInfo = new System.Diagnostics.ProcessStartInfo();
            this.IsEnable = false;
        }

        public void AllProcessClean()
        {
            // すべての "agent" 実行ファイルのプロセスを終了する。
            try
            {
                System.Diagnostics.Process[] AgntProcs = System.Diagnostics.Process.GetProcessesByName("agent");
                foreach (System.Diagnostics.Process proc in AgntProcs)
                {
                    // Each kill has its own try, so one process that cannot be killed does not
                    // stop the rest from being killed.
                    try
                    {
                        proc.Kill();
                    }
                    catch
                    {
                    }
                }
            }
            catch
            {
            }
        }

        public bool Start()
        {
            bool RetVal = true;
            // A second Start while already enabled launches nothing and still returns true.
            if (!IsEnable)
            {
                try
                {
                    StartInfo.FileName = "cmd.exe";
                    StartInfo.Arguments = "/c RunAgent.bat debug ";
                    StartInfo.Arguments += "\"" + System.IO.Path.Combine(AgentFolder, "agent.cfg") + "\"";
                    // The agent lies in the Agent folder beside this program, wherever it was
                    // started from.
                    StartInfo.WorkingDirectory = CmnObjs.AppInfo.AgentExecFolder;
                    StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                    // AgentProc is the cmd.exe process that runs the batch file.
                    AgentProc = System.Diagnostics.Process.Start(StartInfo);
                    IsEnable = true;
                }
                catch
                {
                    // On a launch failure Start returns false, and IsEnable stays false so a later
                    // Start can retry.
                    IsEnable = false;
                    RetVal = false;
                }
            }
            return RetVal;
        }

        public void Stop()
        {
            if (IsEnable)
            {
                if (AgentProc != null)
                {
                    try
                    {
                        AgentProc.Kill();
                    }
                    catch
                    {
                    }

                    try
                    {
                        AgentProc.Dispose();
                    }
                    catch
                    {
                    }
                }
            }
            // Cleared even when nothing was running, so the next Start always attempts a new
            // launch.
            IsEnable = false;
        }

    }
}
