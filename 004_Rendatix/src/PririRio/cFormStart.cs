/*
 * Splash form that performs startup once it is shown. It builds the shared common objects, refuses
 * a second instance, loads the configuration, alarm definitions and settings, chooses the UI
 * language, creates the MTConnect folder and removes stale agent and temp folders. It then hides
 * itself and runs the main form modally. Because Program runs this form, closing it when the main
 * form returns ends the application. Problems found during startup are reported through
 * cCMN_Dialog.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Collections;
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.FormMain;

namespace PririRio
{
	public class cFormStart : System.Windows.Forms.Form
	{
		/// <summary>
		/// Created during startup and handed to cFormMain, so the main form shares the loaded
		/// configuration and settings.
		/// </summary>
		public cCMN_CmnObjs CmnObjs;
		private cCMN_Dialog Dialog;

		private System.Windows.Forms.Label Lbl_OpenMsg;
		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public cFormStart()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}

		private void cFormStart_Shown(object sender, EventArgs e)
		{
			// Refresh paints the splash before the blocking initialization runs on the UI thread.
			this.Refresh();
			IntilaiszeCommonObjects();
			// A refused second instance or a folder that cannot be created has closed this form already.
			if (IsDisposed) return;

			this.Visible = false;
			cFormMain CmdForm = new cFormMain(CmnObjs);
			CmdForm.ShowDialog();

			Close();

		}

		private void IntilaiszeCommonObjects()
		{
			CmnObjs = new cCMN_CmnObjs();
			// Japanese is set before any file is loaded, so dialogs shown before the language step
			// appear in Japanese.
			CmnObjs.Language = eCMN_Language.Japanese;
			CmnObjs.CharString.Language = eCMN_Language.Japanese;

			Dialog = new cCMN_Dialog(CmnObjs);

			// 複数起動抑止機能
			Process ProcessObj = Process.GetCurrentProcess();
			// The list includes this process, so a length above 1 means another process with the
			// same name is running.
			Process[] tProcess = Process.GetProcessesByName(ProcessObj.ProcessName);
			if (tProcess.Length > 1)
			{
				Dialog.ConfirmDialog(eCMN_ErrorID.MultiExecError);
				// The refused instance initializes nothing, so it leaves the running one's folders alone.
				Close();
				return;
			}

			
			// A failed load is reported, and the in-memory items are then saved to that path;
			// startup goes on either way.
			if(!CmnObjs.FILES_Configuration.Load(CmnObjs.AppInfo.FILES_Configuration_FN))
			{
				Dialog.ConfirmDialog(eCMN_ErrorID.ConfigurationFileNotFound);
				CmnObjs.FILES_Configuration.Save(CmnObjs.AppInfo.FILES_Configuration_FN);
			}

			// 動作モードの初期化  通常
			CmnObjs.AppInfo.SetRunMode(CmnObjs.FILES_Configuration.Items.RumMode);
			CmnObjs.AppInfo.SetMtConnectFolder(CmnObjs.FILES_Configuration.Items.DefaultMtConnectFolder);

			// 言語設定
			if (CmnObjs.FILES_Configuration.Items.Language == eCMN_Language.Auto)
			{
				// A culture name starting with "ja", such as "ja-JP", selects Japanese. Any other
				// name, such as "en-US" or "de-DE", selects English with the neutral "en" culture.
				string c = System.Threading.Thread.CurrentThread.CurrentUICulture.ToString();
				if (c.StartsWith("ja"))
				{
					CmnObjs.Language = eCMN_Language.Japanese;
					System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("ja-JP");
					CmnObjs.Language = eCMN_Language.Japanese;
					CmnObjs.CharString.Language = eCMN_Language.Japanese;
				}
				else
				{
					System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en");
					CmnObjs.Language = eCMN_Language.English;
					CmnObjs.CharString.Language = eCMN_Language.English;
				}
			}
			else
			{
				switch (CmnObjs.FILES_Configuration.Items.Language)
				{
					// The default label shares the Japanese case, so any unknown stored value
					// falls back to Japanese.
					default:
					case eCMN_Language.Japanese:
						System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("ja-JP");
						CmnObjs.Language = eCMN_Language.Japanese;
						CmnObjs.CharString.Language = eCMN_Language.Japanese;
						break;
					case eCMN_Language.English:
						System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en");
						CmnObjs.Language = eCMN_Language.English;
						CmnObjs.CharString.Language = eCMN_Language.English;
						break;
				}
			}

			// A missing alarm definition file is only reported, and startup continues.
			if (!CmnObjs.FILES_AlarmDef.Load(CmnObjs.AppInfo.FILES_AlarmDef_FN))
			{
				Dialog.ConfirmDialog(eCMN_ErrorID.AlarmDefFileNotFound);
			}

			// 作業フォルダを生成する
			if (!System.IO.Directory.Exists(CmnObjs.AppInfo.MtConnectFolder))
			{
				try
				{
					System.IO.Directory.CreateDirectory(CmnObjs.AppInfo.MtConnectFolder);
				}
				catch
				{
					// Failing to create this folder is the only load step here that stops startup;
					// the other failures above and below only show a dialog.
					Dialog.ConfirmDialogPostOption(eCMN_ErrorID.FolderCreateError, CmnObjs.AppInfo.MtConnectFolder);
					Close();
					return;
				}
			}

			// Cleanup runs only after the settings have loaded, because it decides which agent
			// folders to keep from the NC list. CheckCount runs either way.
			if (!CmnObjs.FILES_Settings.Load(CmnObjs.AppInfo.FILES_Settings_FN))
			{
				Dialog.ConfirmDialog(eCMN_ErrorID.SettingFileNotFound);
			}
			else
			{
				CleanUpFolder();
			}
			CmnObjs.DataItemInfo.CheckCount();
		}

		/// <summary>
		/// Removes leftover folders. Under the agent folder, TYPE1 keeps subfolders named after
		/// registered NC Ids, enabled or not, and deletes the rest, while TYPE2 deletes every
		/// subfolder. Every subfolder of the temp folder is deleted. Failures are swallowed folder
		/// by folder, and a missing root folder skips its part.
		/// </summary>
		public void CleanUpFolder()
		{
			// settingでの登録
			Hashtable NcList = new Hashtable();
			NcList.Clear();
			foreach (object Itemvalue in CmnObjs.FILES_Settings.Items.NcInfoArrayList)
			{
				cFILES_Settings.cNcInfo NcInfo = (cFILES_Settings.cNcInfo)Itemvalue;
				// A duplicate Id makes Add throw, which is swallowed, so the first NC with that Id
				// is kept.
				try
				{
					// Add() Key 値は重複できない
					NcList.Add(NcInfo.Id, NcInfo);
				}
				catch
				{
				}
			}
			// Agent フォルダ配下の削除
			try
			{
				string[] Dirs = System.IO.Directory.GetDirectories(CmnObjs.AppInfo.MtConnectAgentFolder);
				foreach (string Dir in Dirs)
				{
					string FolderName = Dir;
					switch (CmnObjs.FILES_Settings.Items.System.AgentMode)
					{
						case eCMN_AgentMode.TYPE1:
							try
							{
								// The Hashtable indexer returns null for an unknown key, so a
								// folder whose name matches no NC Id is deleted.
								cFILES_Settings.cNcInfo NcInfo = (cFILES_Settings.cNcInfo) NcList[Path.GetFileName(FolderName)];
								if (NcInfo == null)
								{
									// NcListに設定がない
									try
									{
										DirectoryDeleteAll(FolderName);
									}
									catch
									{
									}
								}
							}
							catch
							{
								// 該当なしで削除
								try
								{
									DirectoryDeleteAll(FolderName);
								}
								catch
								{
								}
							}
							break;
						case eCMN_AgentMode.TYPE2:
							// 削除実施
							try
							{
								DirectoryDeleteAll(FolderName);
							}
							catch
							{
							}
							break;
					}
				}
			}
			catch
			{
			}

			// Mt-connect/temp NCフォルダ削除
			try
			{
				string[] Dirs = Directory.GetDirectories(CmnObjs.AppInfo.MtConnectTempFolder);
				foreach (string Dir in Dirs)
				{
					string FolderName = Dir;
					try
					{
						DirectoryDeleteAll(FolderName);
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

		/// <summary>
		/// Deletes files, then each subfolder with all it holds, then the folder itself; a file
		/// that cannot be deleted makes this throw, which the callers swallow.
		/// </summary>
		void DirectoryDeleteAll(string targetDirectoryPath)
		{
			if (!Directory.Exists(targetDirectoryPath))
			{
				return;
			}

			//ディレクトリ以外の全ファイル、全ディレクトリのパスを取得
			string[] filePaths = Directory.GetFiles(targetDirectoryPath);
			// ファイルの属性を削除
			foreach (string filePath in filePaths)
			{
				// Resetting the attributes to Normal lets read-only files be deleted.
				File.SetAttributes(filePath, FileAttributes.Normal);
				File.Delete(filePath);
			}

			string[] directoryPaths = Directory.GetDirectories(targetDirectoryPath);
			foreach (string directoryPath in directoryPaths)
			{
				DirectoryDeleteAll(directoryPath);   // フォルダを削除
			}
			//中のファイル,ディレクトリがなくなったらフォルダを削除
			Directory.Delete(targetDirectoryPath, false);
		}

		/// <summary>
		/// 使用中のリソースをすべてクリーンアップします。
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Designer-created components are disposed only on an explicit Dispose, not from a
			// finalizer.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows フォーム デザイナで生成されたコード 

		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(cFormStart));
			this.Lbl_OpenMsg = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// Lbl_OpenMsg
			// 
			this.Lbl_OpenMsg.AutoSize = true;
			this.Lbl_OpenMsg.BackColor = System.Drawing.Color.Transparent;
			this.Lbl_OpenMsg.Font = new System.Drawing.Font("MS UI Gothic", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.Lbl_OpenMsg.ForeColor = System.Drawing.Color.Red;
			this.Lbl_OpenMsg.Location = new System.Drawing.Point(35, 61);
			this.Lbl_OpenMsg.Name = "Lbl_OpenMsg";
			this.Lbl_OpenMsg.Size = new System.Drawing.Size(160, 16);
			this.Lbl_OpenMsg.TabIndex = 2;
			this.Lbl_OpenMsg.Text = "Contoso MTConnect";
			// 
			// cFormStart
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.ClientSize = new System.Drawing.Size(380, 90);
			this.ControlBox = false;
			this.Controls.Add(this.Lbl_OpenMsg);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.MinimizeBox = false;
			this.Name = "cFormStart";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Contoso MTConnect";
			this.Shown += new System.EventHandler(this.cFormStart_Shown);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
