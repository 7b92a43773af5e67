/*
 * Starts an MTConnect agent and adapter setup for each enabled NC in the settings list, then hands
 * out NC data samples one at a time while capping how many run at once. The constructor fixes that
 * cap and sizes the per-NC arrays. Initialze clears all state, builds agent files and starts
 * agents and adapters according to the agent mode, and then blocks for a configured startup wait.
 * After that, Submit and NotifyAssert share the ThreadCountExec slot counter: Submit takes a slot
 * for each sample it starts, and NotifyAssert gives one back. Stop shuts down every adapter and
 * agent that was created.
 */
using System.IO;
using Rendatix.MtConnect.Common;
using Rendatix.MtConnect.Files;
using Rendatix.MtConnect.AgentControl;
using Rendatix.MtConnect.AdapterControl;

namespace Rendatix.MtConnect.ManageNcSample
{
	public class cManageNcSample
	{

		private cCMN_CmnObjs CmnObjs;
		/// <summary>
		/// Cap on samples holding a slot at once. It is 1 when the single-task debug flag is set;
		/// otherwise it is the configured thread count, or the CPU core count when that count is 0.
		/// </summary>
		private readonly int ThreadCountMax;
		/// <summary>
		/// Samples started by Submit that NotifyAssert has not yet released; IsReady and IsStop
		/// read it.
		/// </summary>
		private int ThreadCountExec;
		/// <summary>
		/// Round-robin cursor where the next Submit starts looking. It runs from 0 to NcCount-1 and
		/// then wraps back to 0.
		/// </summary>
		private int NextNcIdx;
		public int NcCount;
		/// <summary>
		/// Number of enabled NCs set up by Initialze. Each adapter config receives the value held
		/// at its creation, so the first enabled NC gets 0, the second 1, and so on.
		/// </summary>
		private int EnableNcCount;
		/// <summary>
		/// These three arrays are indexed by position in NcInfoArrayList, and entries for disabled
		/// NCs stay null. In TYPE2 mode only AgentCtrl[0] holds an agent.
		/// </summary>
		private cAgentControl[] AgentCtrl;
		private cAdapterControlConfig[] AdapterCtrlCfg;
		private cAdapterControl[] AdapterCtrl;

		public cAdapterControlConfig.dTaskNotify TaskNotify;

		private readonly bool DBG_ENABLE_SINGLE_TASK = false;
		/// <summary>
		/// Index of the last NC handled by Stop, exposed so callers can follow shutdown progress.
		/// </summary>
		public int CurrStopProcCount;

		public cManageNcSample(cCMN_CmnObjs CmnObjs, cAdapterControlConfig.dTaskNotify TaskNotify)
		{
			this.CmnObjs = CmnObjs;
			this.TaskNotify = TaskNotify;

			if (DBG_ENABLE_SINGLE_TASK)
			{
				ThreadCountMax = 1;
			}
			else
			{
				if (CmnObjs.FILES_Configuration.Items.NcSampleMultiThreadCount == 0)
				{
					ThreadCountMax = CmnObjs.CpuCoreCount;
				}
				else
				{
					ThreadCountMax = CmnObjs.FILES_Configuration.Items.NcSampleMultiThreadCount;
				}
			}

			// The arrays are sized once here, while Initialze loops over the live list count, so
			// the NC list must not grow between construction and Initialze.
			NcCount = CmnObjs.FILES_Settings.Items.NcInfoArrayList.Count;
			AgentCtrl = new cAgentControl[NcCount];
			AdapterCtrlCfg = new cAdapterControlConfig[NcCount];
			AdapterCtrl = new cAdapterControl[NcCount];
		}

		/// <summary>
		/// NC情報初期化
		/// </summary>
		/// <returns></returns>
		public int Initialze()
		{
			// NC情報初期化
			EnableNcCount = 0;
			// Resetting the slot count and cursor lets Initialze run again after Stop without
			// counts left over from the previous run.
			CurrStopProcCount = 0;
			ThreadCountExec = 0;
			NextNcIdx = 0;

			for (int Cnt = 0; Cnt < CmnObjs.FILES_Settings.Items.NcInfoArrayList.Count; Cnt++)
			{
				AgentCtrl[Cnt] = null;
				AdapterCtrlCfg[Cnt] = null;
				AdapterCtrl[Cnt] = null;
			}

			// Any other mode value starts nothing, so Initialze returns 0.
			switch (CmnObjs.FILES_Settings.Items.System.AgentMode)
			{
				case eCMN_AgentMode.TYPE1:
					InitialzeAgentModeType1();
					break;
				case eCMN_AgentMode.TYPE2:
					InitialzeAgentModeType2();
					break;
			}

			// Blocks the caller for WaitAgentStartUp before reporting how many NCs were set up.
			System.Threading.Thread.Sleep(CmnObjs.FILES_Configuration.Items.WaitAgentStartUp);


			return EnableNcCount;
		}

		/// <summary>
		/// TYPE1 gives each enabled NC its own agent folder, named by the NC Id, holding agent.cfg,
		/// rendatix.xml and agent.log. The agent config points at an adapter on 127.0.0.1.
		/// </summary>
		private void InitialzeAgentModeType1()
		{

			int AgentStartIpPortNum = CmnObjs.FILES_Settings.Items.System.AgentStartIpPortNum;
			int AdapterStartIpPortNum = CmnObjs.FILES_Settings.Items.System.AdapterStartIpPortNum;

			for (int Cnt = 0; Cnt < CmnObjs.FILES_Settings.Items.NcInfoArrayList.Count; Cnt++)
			{
				cFILES_Settings.cNcInfo NcInfo = (cFILES_Settings.cNcInfo) CmnObjs.FILES_Settings.Items.NcInfoArrayList[Cnt];
				if (NcInfo.Enable)
// ReSharper disable EmptyGeneralCatchClause
				{
					// Any failure while setting up this NC is swallowed, and the NC is then not
					// counted in EnableNcCount. A folder created or an agent started before the
					// failure is left in place.
					try
					{
						string FolderName = Path.Combine(CmnObjs.AppInfo.MtConnectAgentFolder, NcInfo.Id);
						if (!Directory.Exists(FolderName))
						{
							Directory.CreateDirectory(FolderName);
						}

						string AgentCfgPath = Path.Combine(FolderName, "agent.cfg");
						string AgentRendatixXmlPath = Path.Combine(FolderName, "rendatix.xml");
						string AgentLogPath = Path.Combine(FolderName, "agent.log");
						cFILES_AgentCfg AgentCfg = new cFILES_AgentCfg();
						AgentCfg.CreateType1(CmnObjs.AppInfo.FILES_BaseAgentCfg_FN,
							AgentCfgPath,
							AgentRendatixXmlPath,
							AgentStartIpPortNum.ToString(),
							AgentLogPath,
							NcInfo.Id,
							"127.0.0.1",
							AdapterStartIpPortNum.ToString());

						string RendatixXmlPath = Path.Combine(FolderName, "rendatix.xml");
						cFILES_RendatixXml RendatixXml = new cFILES_RendatixXml(CmnObjs, CmnObjs.AppInfo.FILES_BaseRendatixXml_FN, AgentRendatixXmlPath);
						RendatixXml.CreateType1(NcInfo.Id);

						//  Agent起動
						if (CmnObjs.FILES_Settings.Items.System.AgentEnable)
						{
							AgentCtrl[Cnt] = new cAgentControl(CmnObjs, FolderName);
							AgentCtrl[Cnt].Start();
						}

						// The per-NC temp folder is emptied and recreated so every run starts with
						// an empty folder. DirectoryDelete's success flag is ignored here.
						string TempNcLogFolderPath = System.IO.Path.Combine(CmnObjs.AppInfo.MtConnectTempFolder, NcInfo.Id);
						if (System.IO.Directory.Exists(TempNcLogFolderPath))
						{
							DirectoryDelete(TempNcLogFolderPath);
						}
											
						System.IO.Directory.CreateDirectory(TempNcLogFolderPath);
						AdapterCtrlCfg[Cnt] = new cAdapterControlConfig(AdapterStartIpPortNum,
							NcInfo.NameOrIpAddress, NcInfo.IpPortNum,
							TempNcLogFolderPath, Cnt, EnableNcCount, TaskNotify);
												
						// Adapter起動
						AdapterCtrl[Cnt] = new cAdapterControl(CmnObjs, AdapterCtrlCfg[Cnt],0);
						// An adapter that fails to start is only logged to the console. The NC is
						// still counted and its AdapterCtrl entry stays set, so Submit can still
						// choose it.
						try
						{
							AdapterCtrl[Cnt].Start();
						}
						catch
						{
// ReSharper disable LocalizableElement
							System.Console.WriteLine("AdapterCtrl[{0}].Start() Failed", Cnt.ToString());
// ReSharper restore LocalizableElement
						}
						

						EnableNcCount++;
					}
					catch
					{
					}
				}

				// Ports advance for every list position, enabled or not, so they are tied to
				// position. Example: with base port 7878, the NC at index 2 always gets 7880.
				AgentStartIpPortNum++;
				AdapterStartIpPortNum++;
			}
		}

		/// <summary>
		/// TYPE2 builds one agent in the agent folder root, whose config covers the whole NC list,
		/// and stores it in AgentCtrl[0]. A failure there is swallowed and the adapters are still
		/// started.
		/// </summary>
		private void InitialzeAgentModeType2()
		{

			int AgentStartIpPortNum = CmnObjs.FILES_Settings.Items.System.AgentStartIpPortNum;
			int AdapterStartIpPortNum = CmnObjs.FILES_Settings.Items.System.AdapterStartIpPortNum;

			// MC Agent
			try
			{
				string FolderName = CmnObjs.AppInfo.MtConnectAgentFolder;
				if (!Directory.Exists(FolderName))
				{
					Directory.CreateDirectory(FolderName);
				}

				string AgentCfgPath = Path.Combine(FolderName, "agent.cfg");
				string AgentRendatixXmlPath = Path.Combine(FolderName, "rendatix.xml");
				string AgentLogPath = Path.Combine(FolderName, "agent.log");
				cFILES_AgentCfg AgentCfg = new cFILES_AgentCfg();
				AgentCfg.CreateType2(
					CmnObjs.FILES_Settings.Items.NcInfoArrayList,
					CmnObjs.AppInfo.FILES_BaseAgentCfg_FN,
					AgentCfgPath,
					AgentRendatixXmlPath,
					AgentStartIpPortNum.ToString(),
					AgentLogPath,
					AdapterStartIpPortNum);

				string RendatixXmlPath = Path.Combine(FolderName, "rendatix.xml");
				cFILES_RendatixXml RendatixXml = new cFILES_RendatixXml(CmnObjs, CmnObjs.AppInfo.FILES_BaseRendatixXml_FN, AgentRendatixXmlPath);
				RendatixXml.CreateType2(CmnObjs.FILES_Settings.Items.NcInfoArrayList);

				//  Agent起動
				if (CmnObjs.FILES_Settings.Items.System.AgentEnable)
				{
					AgentCtrl[0] = new cAgentControl(CmnObjs, FolderName);
					AgentCtrl[0].Start();
				}
			}
			catch
			{
			}

			// NC Adapter
			for (int Cnt = 0; Cnt < CmnObjs.FILES_Settings.Items.NcInfoArrayList.Count; Cnt++)
			{
				// Unlike TYPE1, no try surrounds the temp-folder and adapter setup here, so an
				// exception in those steps propagates out of Initialze.
				cFILES_Settings.cNcInfo NcInfo = (cFILES_Settings.cNcInfo)CmnObjs.FILES_Settings.Items.NcInfoArrayList[Cnt];
				if (NcInfo.Enable)
				{
					string TempNcLogFolderPath = System.IO.Path.Combine(CmnObjs.AppInfo.MtConnectTempFolder, NcInfo.Id);
					if (System.IO.Directory.Exists(TempNcLogFolderPath))
					{
						DirectoryDelete(TempNcLogFolderPath);
					}
					System.IO.Directory.CreateDirectory(TempNcLogFolderPath);
					AdapterCtrlCfg[Cnt] = new cAdapterControlConfig(AdapterStartIpPortNum,
						NcInfo.NameOrIpAddress, NcInfo.IpPortNum,
						TempNcLogFolderPath, Cnt, EnableNcCount, TaskNotify);
					
					// Adapter起動
					AdapterCtrl[Cnt] = new cAdapterControl(CmnObjs, AdapterCtrlCfg[Cnt],0);
					try
					{
						AdapterCtrl[Cnt].Start();
					}
					catch
					{
// ReSharper disable LocalizableElement
						System.Console.WriteLine("AdapterCtrl[{0}].Start() Failed", Cnt.ToString());
// ReSharper restore LocalizableElement
					}
					
					EnableNcCount++;
				}

				AgentStartIpPortNum++;
				AdapterStartIpPortNum++;
			}
		}

		/// <summary>
		/// For each index, the adapter is stopped before the agent, and null entries are skipped.
		/// With NcCount 3, CurrStopProcCount ends at 2.
		/// </summary>
		public void Stop()
		{
			for(int Cnt=0; Cnt< NcCount;Cnt++)
			{
				if (AdapterCtrl[Cnt] != null)
				{
					AdapterCtrl[Cnt].Stop();
				}

				if (AgentCtrl[Cnt] != null)
				{
					AgentCtrl[Cnt].Stop();
				}
				CurrStopProcCount = Cnt;
			}
		}

		/// <summary>
		/// Tries to start one sample and returns true when it does, with ViewIdx set to that NC's
		/// list-view index. ViewIdx is 0 when it returns false.
		/// </summary>
		public bool Submit(out int ViewIdx)
		{
			bool result = false;
			ViewIdx = 0;

			if (EnableNcCount == 0)
			{
				// NC数が 0 
				return false;
			}

			if (IsReady)
			{
				try
				{
					bool SubmitFlag = true;

					// Null entries move the cursor on. A busy or too-recent NC ends the call
					// without moving the cursor, so the next call retries that same NC. Example:
					// NcCount 3, entry 1 null, cursor at 0. A sample starts on NC 0 and the cursor
					// moves to 1. On the next call, 1 is skipped; if NC 2 is running, the call
					// returns false with the cursor left at 2.
					while (SubmitFlag)
					{
						if (AdapterCtrl[NextNcIdx] != null)
						{
							cAdapterControl ConrtolObj = AdapterCtrl[this.NextNcIdx];
							if (ConrtolObj.Runnig)
							{
								// サンプリング中
								SubmitFlag = false;
								break;
							}
							else
							{
								System.TimeSpan RunTime = System.DateTime.Now - ConrtolObj.RunnigEndDateTime;
								// NcSamplingMinInterval is in milliseconds since the NC's last
								// sample ended. Example: with 1000 set and the last sample ending
								// 400 ms ago, the call returns false.
								if (RunTime.TotalMilliseconds < CmnObjs.FILES_Settings.Items.System.NcSamplingMinInterval)
								{
									SubmitFlag = false;
									break;
								}
								else
								{
									ViewIdx = ConrtolObj.AdapterConfig.NcListViewIdx;
									SubmitFlag = false;
									// The NC is marked running before sampling starts, so a
									// following Submit sees it as busy.
									ConrtolObj.Runnig = true;
									ConrtolObj.StartNcDataSample();
									// IsReady was checked above, so this always takes a slot, and
									// its result is not used.
									AlocThread();
									result = true;
								}
							}
						}
						if (NextNcIdx == NcCount-1)
						{
							NextNcIdx = 0;
						}
						else
						{
							NextNcIdx++;
						}
					}
				}
				catch
				{
				}
			}
			return result;
		}

		/// <summary>
		/// True while fewer than ThreadCountMax samples hold a slot; Submit starts nothing when it
		/// is false.
		/// </summary>
		public bool IsReady
		{
			get
			{
				if (ThreadCountExec < ThreadCountMax)
				{
					return true;
				}
				else
				{
					return false;
				}
			}
		}
		/// <summary>
		/// True once every slot has been released.
		/// </summary>
		public bool IsStop
		{
			get
			{
				if (ThreadCountExec == 0)
				{
					return true;
				}
				else
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Releases one slot taken by Submit. A call when no slot is held changes nothing.
		/// </summary>
		public void NotifyAssert()
		{
			FreeThread();
		}

		private bool AlocThread()
		{
			bool Result = true;
			if (IsReady)
			{
				ThreadCountExec++;
			}
			else
			{
				Result = false;
			}
			return Result;
		}

		private bool FreeThread()
		{
			bool Result = true;
			if (ThreadCountExec != 0)
			{
				ThreadCountExec--;
			}
			else
			{
				Result = false;
			}
			return Result;
		}

		/// <summary>
		/// Deletes a folder tree on a best-effort basis, carrying on after individual failures. It
		/// returns true if the folder is absent, and false if any file, subfolder or the folder
		/// itself could not be deleted. Errors from listing the contents are swallowed.
		/// </summary>
		private bool DirectoryDelete(string TargetPath)
		{
			bool Result = true;
			if (!System.IO.Directory.Exists(TargetPath))
			{
				// 存在しない
				return true;
			}

			try
			{
				string[] EntryFilePathArray = System.IO.Directory.GetFiles(TargetPath);
				foreach (string EntryFilePath in EntryFilePathArray)
				{
					try
					{
						// Resetting the attributes to Normal lets read-only files be deleted.
						System.IO.File.SetAttributes(EntryFilePath, FileAttributes.Normal);
						System.IO.File.Delete(EntryFilePath);
					}
					catch
					{
						Result = false;
					}
				}
			}
			catch 
			{
			}

			try
			{
				string[] EntryFolderPathArray = System.IO.Directory.GetDirectories(TargetPath);
				foreach (string EntryFolderPath in EntryFolderPathArray)
				{
					try
					{
						if (!DirectoryDelete(EntryFolderPath))
						{
							Result = false;
						}
					}
					catch
					{
						Result = false;
					}
				}
			}
			catch
			{
			}

			try
			{
				// 指定先のフォルダ削除

				System.IO.Directory.Delete(TargetPath, false);
			}
			catch 
			{
				Result = false;
			}
			
			return Result;
		}

	}
}
