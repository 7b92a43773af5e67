/*
 * Collects raw data from a CNC over a BCommLib network connection and keeps the latest values in
 * public fields for other code to read. Connect checks that the local work folder exists, then
 * configures and opens the device. Receive then runs the collection stages in a fixed order, and
 * Disconnect closes the device. Most stages ask the NC for a named dataset, write the reply into a
 * .NC file in the work folder, close that file and hand it to a matching cFILES_ parser, which
 * fills the fields by ref; ReceivePLC_BX181 reads into memory instead. Every stage returns a
 * cCMN_NcSamplingResult, and Receive stops at the first one that is not OK.
 */
using System;
using Rendatix.MtConnect.Common;
using Rendatix.BCommLib;
using Rendatix.MtConnect.Files;

namespace Rendatix.MtConnect.DataCollector
{
	/// <summary>
	/// One instance owns one BCommLib object and one cConfig, and overwrites its public fields in
	/// place on each successful stage; a stage that fails part way can leave some of its fields
	/// updated and others holding values from an earlier cycle.
	/// </summary>
	public class cDCOL_DataCollector
	{
		//データを採取するCNC専用のクラスです。
		//粗データを採取するクラスですので、クラスには演算処理など高度な
		//プログラムがあってはなりません。
		//データの取れ方はCNCの仕様によって異なりますので、CNCの仕様書を
		//よく確認するようにしてください。


		//コンフィグ
		private cConfig Config;

		/// <summary>
		/// Settings are copied in once by the constructor; Connect passes NcAddress, NcPort,
		/// Timeout and WorkFolder to BCommLib.Config, and WorkFolder is also where every .NC reply
		/// file is written.
		/// </summary>
		public class cConfig
		{
			//コンストラクタ
			//メインプログラムの構造体から設定値を転記すること
			public string NcAddress;
			/// <summary>
			/// Passed unchanged as the timeout argument of BCommLib.Config in Connect.
			/// </summary>
			public int NcPort;
			public int Timeout;
			public string WorkFolder;
            /// <summary>
            /// The constructor does not set this, so it stays true unless a caller assigns it.
            /// </summary>
            public bool CrLf = true;

            public cConfig(string NcAddress, int NcPort, int Timeout, string WorkFolder)
			{
				this.NcAddress = NcAddress;
				this.NcPort = NcPort;
				this.Timeout = Timeout;
				this.WorkFolder = WorkFolder;
			}
		}

		//便利クラス
        public BCommLib.BCommLib BCommLib;	//デバイスライブラリ


        //採取したデータを格納する領域

        public int  SYSC99_DbNum_Macro_M;
        /// <summary>
        /// Stays 0 until ReceiveSYSC99 reads it; the _M counterpart above starts from the
        /// constructor argument and is overwritten by that same method.
        /// </summary>
        public int  SYSC99_DbNum_Macro_I;

        //アラーム情報
        public string[] ALARM_CurrentArray = new string[18];
        /// <summary>
        /// Holds 0 or 1 after ReceivePLC_BX181 succeeds; a failed read leaves the previous value in
        /// place.
        /// </summary>
        public int PLC_BX181;
        /// <summary>
        /// Both PLC arrays go to cFILES_Plcdat.GetPlcData by ref, so the parser may fill them in
        /// place or replace them; 512 and 2048 are only the sizes of the starting arrays.
        /// </summary>
        public ushort[] PLC_MrelayArray = new ushort[512];
        public short[] PLC_DregisterAllay = new short[2048];
        /// <summary>
        /// Each IO_ field is filled by cFILES_Io_C00.GetFieldValue with the matching eID, from M00
        /// through ALMLV2.
        /// </summary>
        public int IO_M00;
        public int IO_M30_1;
        public int IO_M30_2;
        public int IO_AUTO;
        public int IO_STL;
        public int IO_MEMOK;
        public int IO_MEMMOD;
        public int IO_ALM;
        public int IO_ALMLV1;
        public int IO_ALMLV2;
        /// <summary>
        /// All 500 entries are created in the constructor, so GetMacroValue receives an array with
        /// no null elements.
        /// </summary>
        public cCMN_MacroValue[] MCRS_ValuesAllay = new cCMN_MacroValue[500];
        /// <summary>
        /// X, Y and Z are written one by one into this existing object by ref in ReceivePDSP, so it
        /// must exist before that call; the shown code never replaces it.
        /// </summary>
        public cCMN_Cood3D PDSP_AbsPos = new cCMN_Cood3D();
        public double PDSP_Feedrate = 0;
        /// <summary>
        /// Four counters; index n-1 holds the NC_n values read from the WKCNTR dataset.
        /// </summary>
        public cCMN_WorkCounter[] WKCNTR_WorkCounterAllay = new cCMN_WorkCounter[4];
	    /// <summary>
	    /// Ten history entries, all created in the constructor before ReceivePRD3 passes the array
	    /// by ref.
	    /// </summary>
	    public cCMN_MachineStatus[] PRD3_MachineStatusHistAllay = new cCMN_MachineStatus[10];
        /// <summary>
        /// Stays METRIC until ReceiveSYSC99 reads CurrUnit.
        /// </summary>
        public eCMN_Unit SYSC99_Unit = eCMN_Unit.METRIC;
		/// <summary>
		/// Stays MANUAL until ReceivePANEL maps the panel mode code.
		/// </summary>
		public eCMN_Mode PANAL_Mode = eCMN_Mode.MANUAL;

		/// <summary>
		/// Makes no connection; it only stores the config, creates the BCommLib object and seeds
		/// SYSC99_DbNum_Macro_M with macro_db_num, which a successful ReceiveSYSC99 later
		/// overwrites. The loops fill every array with empty strings or new objects, so readers and
		/// parsers never meet null entries.
		/// </summary>
		public cDCOL_DataCollector(cConfig Config, int macro_db_num)
		{
            this.SYSC99_DbNum_Macro_M = macro_db_num;

			this.Config = Config;
			this.BCommLib = new BCommLib.BCommLib();

			// The 18 alarm slots start as empty strings, so code that reads them before the first
			// ReceiveALARM sees blanks, not null.
			for (int ii = 0; ii < this.ALARM_CurrentArray.Length; ii++) {
				ALARM_CurrentArray[ii] = String.Empty;
			}

			for (int ii = 0; ii < this.WKCNTR_WorkCounterAllay.Length; ii++) {
				this.WKCNTR_WorkCounterAllay[ii] = new cCMN_WorkCounter();
			}

			for (int ii = 0; ii < this.MCRS_ValuesAllay.Length; ii++) {
				this.MCRS_ValuesAllay[ii] = new cCMN_MacroValue();
			}

            for (int ii = 0; ii < this.PRD3_MachineStatusHistAllay.Length; ii++) {
                PRD3_MachineStatusHistAllay[ii] = new cCMN_MachineStatus();
            }

		}//End of Sub New


		//NCに接続する
		public cCMN_NcSamplingResult Connect()
		{
			//作業フォルダの存在チェック
			if (!CheckWorkingFolder()) {
				// A missing folder is reported before any device call, with the folder path as
				// detail and BCommLib.Result.OK because no communication took place.
				return new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.WorkFolderNotExist, Config.WorkFolder, Rendatix.BCommLib.Result.OK, 0);
			}
			//デバイスを閉じる
			this.BCommLib.Close();

			//デバイスの設定
			BCommLib.Result br = this.BCommLib.Config(Rendatix.BCommLib.Device.Network, Config.NcAddress, Config.NcPort, true, Config.Timeout, true, Config.WorkFolder);

			// The device is closed just before Config, so calling Connect again always starts from
			// a closed device. A Config failure returns CommError with the library's own result
			// code and does not try Open.
			if (br != Rendatix.BCommLib.Result.OK) {
				//デバイスの設定が失敗
				return new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, String.Empty, br, 0);
			}

			//デバイスを開く
			br = this.BCommLib.Open();

			// The result code from Open is passed through on failure; on success the same br, now
			// OK, goes into the OK result.
			if (br != Rendatix.BCommLib.Result.OK) {
				//デバイスを開くのが失敗

				return new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, String.Empty, br, 0);
			}

			//終了時処理
			return new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);
		}

		//NCからデータを採取する
		public cCMN_NcSamplingResult Receive()
		{
			//NCの作業ディレクトリをルートに変更する
			cCMN_NcSamplingResult cns = ChangeRootFolder();

			// ChangeRootFolder has to succeed before any dataset is requested. Each later stage
			// runs only if every earlier one returned OK, so a failure in ReceiveALARM, for
			// example, leaves the PLC, IO, position, counter, macro, history and mode fields as
			// they were after the last good cycle.
			if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
				return cns;
			}

			//サマリーの採取
			cns = ReceiveALARM();

			if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
				return cns;
			}

			//PLCDATの採取
			cns = ReceivePLCDAT();

			if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
				return cns;
			}

            //BX181の採取
            cns = ReceivePLC_BX181();
            if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
                return cns;
            }


            //I/Oの採取
            cns = ReceiveIO();

			if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
				return cns;
			}

            //PDSPの採取
			cns = ReceivePDSP();

			if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
				return cns;
			}

			//WKCNTRの採取
			cns = ReceiveWKCNTR();

			if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
				return cns;
			}

            //共有変数の採取
            cns = ReceiveMCRS();

            if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
            	return cns;
            }

            //PRD3の採取
            cns = ReceivePRD3();
            // ReceiveSYSC99 is not called in this sequence, so the unit and the macro DB numbers
            // change only when a caller invokes it directly.
            if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK)
            {
                return cns;
            }

            //PANELの採取
            cns = ReceivePANEL();
			if (cns.SummaryResult != cCMN_NcSamplingResult.eSummaryResult.OK) {
				return cns;
			}

            //終了時処理
            return new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, Rendatix.BCommLib.Result.OK, 0);
		}

		//NCとのデバイスを閉じる
		public cCMN_NcSamplingResult Disconnect()
		{
			// Disconnect reports OK whatever happens inside Close, because nothing from that call
			// is inspected.
			this.BCommLib.Close();

			//終了時処理
			return new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, Rendatix.BCommLib.Result.OK, 0);
		}

		//作業フォルダの存在チェック
		private bool CheckWorkingFolder()
		{
			// Returns false for a missing folder and also when Directory.Exists throws. A null or
			// empty WorkFolder also gives false, because Directory.Exists returns false for those.
			bool bsts = true;

			try {
				if (!System.IO.Directory.Exists(Config.WorkFolder)) {
					bsts = false;
				}

			} catch {
				bsts = false;
			}

			return bsts;
		}



		//NCの作業ディレクトリをルートに変更する
		public cCMN_NcSamplingResult ChangeRootFolder()
		{
			// Sets the NC-side working folder to "/" through BCommLib.ChangeFolder; Receive calls
			// this at the start of every cycle.
			cCMN_NcSamplingResult cns;
            BCommLib.Result br;

			int nc_err_num = 0;

			//NCの作業ディレクトリをルートに変更する
			br = this.BCommLib.ChangeFolder("/", ref nc_err_num);

			// On failure, the NC's own error number from ChangeFolder goes into the result
			// together with the detail "CHGFLD".
			if (br != Rendatix.BCommLib.Result.OK) {
				//NCのエラー番号
				//CHGFLDのとき、作業ディレクトリの指定が誤っているとありますが、
				///は指定値を絶対パスに変換する際の特殊な結果になります。

				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "CHGFLD", br, nc_err_num);
				return cns;
			}

			//終了時処理
			cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

			return cns;

		}//End of Function ChangeCurrentFolder


		//サマリーの採取
		public cCMN_NcSamplingResult ReceiveALARM()
		{
			cCMN_NcSamplingResult cns;
            System.IO.FileStream fs;
            BCommLib.Result br;

			int nc_err_num = 0;

			// FileMode.Create below truncates any existing ALARM.NC, so the parser never reads
			// leftover data from an earlier cycle.
			string filepath = System.IO.Path.Combine(Config.WorkFolder, "ALARM.NC");

			//ファイルを開く
			try {
				fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//FileStreamにファイルの内容を受け取らせる
			br = this.BCommLib.Receive("ALARM", fs, ref nc_err_num);

			//The response of GET command is:
			//           NREADY:99A00
			//           " 99011 ?NC I/O ERR"

			if (br != Rendatix.BCommLib.Result.OK) {
				// After a communication error the partly written file is closed and left on disk.
				// The result carries nc_err_num from Receive and the dataset name as detail.
				fs.Close();
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "ALARM", br, nc_err_num);
				return cns;
			}

			try {
				// Closing flushes the written bytes to disk before cFILES_Alarm.Load opens the
				// file again by its path.
				fs.Close();
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【始まり】

			cFILES_Alarm files = new cFILES_Alarm();
			// A load failure is a FileAccessError with the full path as detail, while a parse
			// failure below is a DataError that names only the file.
			if (!files.Load(filepath)) {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}


			//ALARM
			if (!files.GetCurrAlarm(ref ALARM_CurrentArray)) {
				// GetCurrAlarm takes the array by ref, so it may fill the 18 slots in place or
				// swap in a different array.
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, System.IO.Path.GetFileName(filepath), Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【終わり】

			//終了時処理
			cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

			return cns;
		}//End of Function CollectSummaryData

		//PLCデータの採取
		public cCMN_NcSamplingResult ReceivePLCDAT()
		{
			cCMN_NcSamplingResult cns;
			System.IO.FileStream fs;
			BCommLib.Result br;

			int nc_err_num = 0;

			string filepath = System.IO.Path.Combine(Config.WorkFolder, "PLCDAT.NC");

			//ファイルを開く
			try {
				fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//FileStreamにファイルの内容を受け取らせる
			br = this.BCommLib.BinReceive("PLCDAT", fs, ref nc_err_num);

			//The response of GET command is:
			//           NREADY:99A00
			//           " 99011 ?NC I/O ERR"

			if (br != Rendatix.BCommLib.Result.OK) {
				// PLCDAT is the only file-based dataset fetched with BinReceive instead of
				// Receive; the open, error and close handling is the same as in the other stages.
				fs.Close();
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "PLCDAT", br, nc_err_num);
				return cns;
			}

			try {
				fs.Close();
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【始まり】

            cFILES_Plcdat files = new cFILES_Plcdat();
            if (files.Load(filepath) == false) {
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

            //共有リレー・データレジスタを格納する
            string value = String.Empty;
            // A GetPlcData failure gives DataError with an empty detail, since value stays
            // String.Empty.
            if (files.GetPlcData(ref PLC_MrelayArray, ref PLC_DregisterAllay) == false) {
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, value, Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

            //ファイルからデータを読み出して変数に格納する --------------------【終わり】

            //終了時処理
            cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

			return cns;
		}//End of Function CollectSummaryData


        /// <summary>
        /// Reads the single PLC device "BX  181" straight into a MemoryStream, with no file in the
        /// work folder. Only the first byte of the reply counts: byte 48 sets PLC_BX181 to 0, byte
        /// 49 sets it to 1, and any other byte returns DataError with PLC_BX181 unchanged.
        /// </summary>
        public cCMN_NcSamplingResult ReceivePLC_BX181()
        {
            cCMN_NcSamplingResult cns;
            BCommLib.Result br;

            int nc_err_num = 0;

            System.IO.MemoryStream ms = new System.IO.MemoryStream();

            //読み込む
            br = this.BCommLib.ReadPlcData("BX  181", ms, ref nc_err_num);

            if (br != Rendatix.BCommLib.Result.OK)
            {
                //エラー
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "READPLCD", br, nc_err_num);
                return cns;
            }

            //受け取ったデータを解析する -----------------------------------------

            //応答内容はストリームに入っている
            try {
                //ストリームを先頭に戻す
                ms.Seek(0, System.IO.SeekOrigin.Begin);

                //ストリームから1バイト読み出す
                int ii = ms.ReadByte();

                //レスポンスから取り出した値を変換する
                switch ((byte)ii) {
                    // An empty reply makes ReadByte return -1, which still ends as DataError:
                    // either the default case catches the cast value or the catch below catches an
                    // overflow.
                    case 48:
                        PLC_BX181 = 0;
                        break;
                    case 49:
                        PLC_BX181 = 1;
                        break;
                    default:
                        cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, "READPLCD", Rendatix.BCommLib.Result.OK, 0);
                        return cns;
                }

            } catch {
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, "READPLCD", Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

            //終了時処理
            cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

            return cns;
        }

        //I/Oの採取
        public cCMN_NcSamplingResult ReceiveIO()
		{
			cCMN_NcSamplingResult cns;
            System.IO.FileStream fs;
            BCommLib.Result br;

			int nc_err_num = 0;

            // IO.NC is truncated and rewritten on every call, the same way as the other dataset
            // files.
            string filepath = System.IO.Path.Combine(Config.WorkFolder, "IO.NC");

			//ファイルを開く
			try {
				fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//FileStreamにファイルの内容を受け取らせる
			br = this.BCommLib.Receive("IO", fs, ref nc_err_num);

			//The response of GET command is:
			//           NREADY:99A00
			//           " 99011 ?NC I/O ERR"

			if (br != Rendatix.BCommLib.Result.OK) {
				fs.Close();
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "IO", br, nc_err_num);
				return cns;
			}

			try {
				fs.Close();
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【始まり】

			cFILES_Io_C00 files = new cFILES_Io_C00();
			if (files.Load(filepath) == false) {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//I/O情報を格納する

            bool ok_if = true;
            // Every field is tried even after one fails, so all readable IO values are stored.
            // err_fld keeps only the last failure; if both STL and ALM fail, for example, the
            // detail is "ALM".
            string err_fld = string.Empty;

            if (files.GetFieldValue(cFILES_Io_C00.eID.M00,    ref IO_M00) == false) {
                ok_if = false;
                err_fld = "M00";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.M30_1, ref IO_M30_1) == false) {
                ok_if = false;
                err_fld = "M30_1";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.M30_2, ref IO_M30_2) == false) {
                ok_if = false;
                err_fld = "M30_2";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.AUTO, ref IO_AUTO) == false) {
                ok_if = false;
                err_fld = "AUTO";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.STL, ref IO_STL) == false) {
                ok_if = false;
                err_fld = "STL";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.MEMOK, ref IO_MEMOK) == false) {
                ok_if = false;
                err_fld = "MEMOK";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.MEMMOD, ref IO_MEMMOD) == false) {
                ok_if = false;
                err_fld = "MEMMOD";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.ALM, ref IO_ALM) == false) {
                ok_if = false;
                err_fld = "ALM";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.ALMLV1, ref IO_ALMLV1) == false) {
                ok_if = false;
                err_fld = "ALMLV1";
            }

            if (files.GetFieldValue(cFILES_Io_C00.eID.ALMLV2, ref IO_ALMLV2) == false) {
                ok_if = false;
                err_fld = "ALMLV2";
            }

            if(ok_if == false)
            {
                // A single DataError covers any number of failed fields, and fields that were read
                // before or after the failure keep their new values.
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, err_fld, Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

			

			//ファイルからデータを読み出して変数に格納する --------------------【終わり】

			//終了時処理
			cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

			return cns;
		}

		//PDSPの採取
		public cCMN_NcSamplingResult ReceivePDSP()
		{
			cCMN_NcSamplingResult cns;
            System.IO.FileStream fs;
            BCommLib.Result br;

			int nc_err_num = 0;

            string filepath = System.IO.Path.Combine(Config.WorkFolder, "PDSP.NC");

			//ファイルを開く
			try {
				fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//FileStreamにファイルの内容を受け取らせる
			br = this.BCommLib.Receive("PDSP", fs, ref nc_err_num);

			//The response of GET command is:
			//           NREADY:99A00
			//           " 99011 ?NC I/O ERR"

			if (br != Rendatix.BCommLib.Result.OK) {
				fs.Close();
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "PDSP", br, nc_err_num);
				return cns;
			}

			try {
				fs.Close();
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【始まり】

			cFILES_Pdsp_C00 files = new cFILES_Pdsp_C00();
			if (files.Load(filepath) == false) {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

            bool ok_if = true;
            string err_fld = string.Empty;

			// Each axis is written into PDSP_AbsPos by ref, and FEEDRATE goes into PDSP_Feedrate.
			// This uses the same try-every-field, report-the-last-failure pattern as ReceiveIO.
			if (files.GetFieldValue(cFILES_Pdsp_C00.eID.ABSPOS_X, ref PDSP_AbsPos.X) == false) {
                ok_if = false;
                err_fld = "ABSPOS_X";
            }

            if (files.GetFieldValue(cFILES_Pdsp_C00.eID.ABSPOS_Y, ref PDSP_AbsPos.Y) == false) {
                ok_if = false;
                err_fld = "ABSPOS_Y";
            }

            if (files.GetFieldValue(cFILES_Pdsp_C00.eID.ABSPOS_Z, ref PDSP_AbsPos.Z) == false) {
                ok_if = false;
                err_fld = "ABSPOS_Z";
            }

            if (files.GetFieldValue(cFILES_Pdsp_C00.eID.FEEDRATE, ref PDSP_Feedrate) == false) {
                ok_if = false;
                err_fld = "FEEDRATE";
            }

            if(ok_if == false)
            {
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, err_fld, Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

			//ファイルからデータを読み出して変数に格納する --------------------【終わり】

			//終了時処理
			cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, string.Empty, br, 0);

			return cns;
		}

		//WKCNTRの採取
		public cCMN_NcSamplingResult ReceiveWKCNTR()
		{
            cCMN_NcSamplingResult cns;
            System.IO.FileStream fs;
            BCommLib.Result br;

            int nc_err_num = 0;

			string filepath = System.IO.Path.Combine(Config.WorkFolder, "WKCNTR.NC");

			//ファイルを開く
			try {
				fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//FileStreamにファイルの内容を受け取らせる
			br = this.BCommLib.Receive("WKCNTR", fs, ref nc_err_num);

			//The response of GET command is:
			//           NREADY:99A00
			//           " 99011 ?NC I/O ERR"

			if (br != Rendatix.BCommLib.Result.OK) {
				fs.Close();
				// A communication error here carries an empty detail instead of the dataset name,
				// so only the result code and nc_err_num identify it.
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, String.Empty, br, nc_err_num);
				return cns;
			}

			try {
				fs.Close();
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【始まり】

			cFILES_Wkcntr_C00 files = new cFILES_Wkcntr_C00();
			if (files.Load(filepath) == false) {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

            bool ok_if = true;
            string err_fld = string.Empty;

            // Each counter gets Count, Current, Finsh and Notice from its NC_n identifiers, with
            // counter n stored at index n-1; NC_3_FINISH, for example, goes to
            // WKCNTR_WorkCounterAllay[2].Finsh.
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_1_COUNT, ref WKCNTR_WorkCounterAllay[0].Count) == false) {
                ok_if = false;
                err_fld = "NC_1_COUNT";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_1_CURRENT, ref WKCNTR_WorkCounterAllay[0].Current) == false) {
                ok_if = false;
                err_fld = "NC_1_CURRENT";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_1_FINISH, ref WKCNTR_WorkCounterAllay[0].Finsh) == false) {
                ok_if = false;
                err_fld = "NC_1_FINISH";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_1_NOTICE, ref WKCNTR_WorkCounterAllay[0].Notice) == false) {
                ok_if = false;
                err_fld = "NC_1_NOTICE";
            }

            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_2_COUNT, ref WKCNTR_WorkCounterAllay[1].Count) == false) {
                ok_if = false;
                err_fld = "NC_2_COUNT";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_2_CURRENT, ref WKCNTR_WorkCounterAllay[1].Current) == false) {
                ok_if = false;
                err_fld = "NC_2_CURRENT";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_2_FINISH, ref WKCNTR_WorkCounterAllay[1].Finsh) == false) {
                ok_if = false;
                err_fld = "NC_2_FINISH";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_2_NOTICE, ref WKCNTR_WorkCounterAllay[1].Notice) == false) {
                ok_if = false;
                err_fld = "NC_2_NOTICE";
            }

            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_3_COUNT, ref WKCNTR_WorkCounterAllay[2].Count) == false) {
                ok_if = false;
                err_fld = "NC_3_COUNT";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_3_CURRENT, ref WKCNTR_WorkCounterAllay[2].Current) == false) {
                ok_if = false;
                err_fld = "NC_3_CURRENT";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_3_FINISH, ref WKCNTR_WorkCounterAllay[2].Finsh) == false) {
                ok_if = false;
                err_fld = "NC_3_FINISH";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_3_NOTICE, ref WKCNTR_WorkCounterAllay[2].Notice) == false) {
                ok_if = false;
                err_fld = "NC_3_NOTICE";
            }

            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_4_COUNT, ref WKCNTR_WorkCounterAllay[3].Count) == false) {
                ok_if = false;
                err_fld = "NC_4_COUNT";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_4_CURRENT, ref WKCNTR_WorkCounterAllay[3].Current) == false) {
                ok_if = false;
                err_fld = "NC_4_CURRENT";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_4_FINISH, ref WKCNTR_WorkCounterAllay[3].Finsh) == false) {
                ok_if = false;
                err_fld = "NC_4_FINISH";
            }
            if (files.GetFieldValue(cFILES_Wkcntr_C00.eID.NC_4_NOTICE, ref WKCNTR_WorkCounterAllay[3].Notice) == false) {
                ok_if = false;
                err_fld = "NC_4_NOTICE";
            }
			
            if(ok_if == false)
            {
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, err_fld, Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

			//ファイルからデータを読み出して変数に格納する --------------------【終わり】

			//終了時処理
			cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

			return cns;
		}

		//MCRSの採取
		public cCMN_NcSamplingResult ReceiveMCRS()
		{
			cCMN_NcSamplingResult cns;
            System.IO.FileStream fs;
            BCommLib.Result br;

			int nc_err_num = 0;
			// rcv_cmd names both the requested dataset and the file, MCRSDD.NC. Open and close
			// failures report rcv_cmd as detail instead of the full path.
			string rcv_cmd = "MCRSDD";

            string filepath = System.IO.Path.Combine(Config.WorkFolder, rcv_cmd + ".NC");

			//ファイルを開く
			try {
				fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, rcv_cmd, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//FileStreamにファイルの内容を受け取らせる
			br = this.BCommLib.Receive(rcv_cmd, fs, ref nc_err_num);

			//The response of GET command is:
			//           NREADY:99A00
			//           " 99011 ?NC I/O ERR"

			if (br != Rendatix.BCommLib.Result.OK) {
				fs.Close();
				// Like WKCNTR, a communication error here carries an empty detail.
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, String.Empty, br, nc_err_num);
				return cns;
			}

			try {
				fs.Close();
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, rcv_cmd, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【始まり】

			cFILES_Macro_C00 files = new cFILES_Macro_C00();
			if (files.Load(filepath) == false) {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, System.IO.Path.GetFileName(filepath), Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【終わり】
			{
                string errfld = String.Empty;
				// GetMacroValue reports the failing field through errfld, and that value becomes
				// the DataError detail.
				if (files.GetMacroValue(ref MCRS_ValuesAllay, ref errfld) == false) {
					cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, errfld, Rendatix.BCommLib.Result.OK, 0);
					return cns;
				}
			}

			//終了時処理
			cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

			return cns;

		}//End of Function

        //共通情報の採取
		public cCMN_NcSamplingResult ReceiveSYSC99()
		{
			cCMN_NcSamplingResult cns;
			System.IO.FileStream fs = null;
			BCommLib.Result br;

			int nc_err_num = 0;

			// The whole body sits in try/finally, so the stream is closed on every exit, including
			// the CommError return, which does not close it itself. Calling Close on a FileStream
			// that is already closed has no effect, so the normal path's earlier Close is
			// harmless.
			try {
				string filepath = System.IO.Path.Combine(Config.WorkFolder, "SYSC99.NC");

				//ファイルを開く
				try {
					fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
				} catch {
					cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
					return cns;
				}

				br = this.BCommLib.Receive("SYSC99", fs, ref nc_err_num);

				if (br != Rendatix.BCommLib.Result.OK) {
					cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "SYSC99", br, nc_err_num);
					return cns;
				}

				try {
					fs.Close();
				} catch {
					cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
					return cns;
				}

                //ファイルからデータを読み出して変数に格納する --------------------【始まり】

                cFILES_Sysc99_C00 files = new cFILES_Sysc99_C00();

				if (files.Load(filepath) == false) {
					cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
					return cns;
				}

                    // As in ReceiveIO, all three fields are tried and err_fld keeps the last one
                    // that failed.
                    bool ok_if = true;
                    string err_fld = string.Empty;

                    int macro_i_unit = 0;
                    if (files.GetFieldValue(cFILES_Sysc99_C00.eID.CurrUnit, ref macro_i_unit) == false) {
                        ok_if = false;
                        err_fld = "CurrUnit";
                    } else {
                        //インチ１、メトリック０
                        if (macro_i_unit == 1) {
                            // Only 1 selects INCH; 0 and every other value, 2 for example, select
                            // METRIC.
                            this.SYSC99_Unit = eCMN_Unit.INCH;
                        } else {
                            this.SYSC99_Unit = eCMN_Unit.METRIC;
                        }
                    }

                    // A successful read replaces the macro_db_num value that the constructor
                    // stored.
                    if (files.GetFieldValue(cFILES_Sysc99_C00.eID.DbNumMacro_M, ref this.SYSC99_DbNum_Macro_M) == false) {
                        ok_if = false;
                        err_fld = "DbNumMacro_M";
                    }
                    if (files.GetFieldValue(cFILES_Sysc99_C00.eID.DbNumMacro_I, ref this.SYSC99_DbNum_Macro_I) == false) {
                        ok_if = false;
                        err_fld = "DbNumMacro_I";
                    }

                    if (ok_if == false) {
                        cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, err_fld, Rendatix.BCommLib.Result.OK, 0);
                        return cns;
                    }

                //ファイルからデータを読み出して変数に格納する --------------------【終わり】
            } finally {
				//ファイルが残っていたら、強制的に閉じる
				try {
					if (fs != null) {
						fs.Close();
						fs.Dispose();
					}
				} catch {}
			}

			//終了時処理
			cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

			// br can only be OK at this point, because the CommError path returns inside the try.
			return cns;
		}

        //PRD3の採取
        public cCMN_NcSamplingResult ReceivePRD3()
        {
            cCMN_NcSamplingResult cns;
            System.IO.FileStream fs;
            BCommLib.Result br;

            int nc_err_num = 0;

            string filepath = System.IO.Path.Combine(Config.WorkFolder, "PRD3.NC");

            //ファイルを開く
            try {
                fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
            } catch {
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

            //FileStreamにファイルの内容を受け取らせる
            br = this.BCommLib.Receive("PRD3", fs, ref nc_err_num);

            //The response of GET command is:
            //           NREADY:99A00
            //           " 99011 ?NC I/O ERR"

            if (br != Rendatix.BCommLib.Result.OK) {
                fs.Close();
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "PRD3", br, nc_err_num);
                return cns;
            }

            try {
                fs.Close();
            } catch {
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

            //ファイルからデータを読み出して変数に格納する --------------------【始まり】

            cFILES_Prd3_C00 files = new cFILES_Prd3_C00();
            if (files.Load(filepath) == false) {
                cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
                return cns;
            }

            {
                string errfld = String.Empty;
                if (files.GetMachineStatusHist(ref PRD3_MachineStatusHistAllay) == false) {
                    // A failure of GetMachineStatusHist is reported with the fixed detail "PRD3".
                    cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, "PRD3", Rendatix.BCommLib.Result.OK, 0);
                    return cns;
                }
            }

            //ファイルからデータを読み出して変数に格納する --------------------【終わり】

            //終了時処理
            cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, string.Empty, br, 0);

            return cns;
        }

        //PANELの採取
        public cCMN_NcSamplingResult ReceivePANEL()
		{
			cCMN_NcSamplingResult cns;
			System.IO.FileStream fs;
			BCommLib.Result br;

			int nc_err_num = 0;

			string filepath = System.IO.Path.Combine(Config.WorkFolder, "PANEL.NC");

			//ファイルを開く
			try {
				fs = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//FileStreamにファイルの内容を受け取らせる
			br = this.BCommLib.Receive("PANEL", fs, ref nc_err_num);

			//The response of GET command is:
			//           NREADY:99A00
			//           " 99011 ?NC I/O ERR"

			if (br != Rendatix.BCommLib.Result.OK) {
				fs.Close();
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.CommError, "PANEL", br, nc_err_num);
				return cns;
			}

			try {
				fs.Close();
			} catch {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			//ファイルからデータを読み出して変数に格納する --------------------【始まり】

			cFILES_Panel_C00 files = new cFILES_Panel_C00();
			if (files.Load(filepath) == false) {
				cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.FileAccessError, filepath, Rendatix.BCommLib.Result.OK, 0);
				return cns;
			}

			{
				string value = String.Empty;
				string outvalue = String.Empty;

				// The mode arrives as a string; if it can't be read, the DataError detail is
				// "PANEL:Mode".
				if (files.GetFieldValue(cFILES_Panel_C00.eID.Mode, ref outvalue) == false) {
					cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.DataError, "PANEL:Mode", Rendatix.BCommLib.Result.OK, 0);
					return cns;
				}

				// The codes "0" to "3" map to the four modes. Any other text, such as "5" or an
				// empty string, falls back to AUTOMATIC instead of failing.
				switch (outvalue) {
					case "0":
						this.PANAL_Mode = eCMN_Mode.MANUAL;
						break;
					case "1":
						this.PANAL_Mode = eCMN_Mode.MANUAL_DATA_INPUT;
						break;
					case "2":
						this.PANAL_Mode = eCMN_Mode.AUTOMATIC;
						break;
					case "3":
						this.PANAL_Mode = eCMN_Mode.EDIT;
						break;
					default:
						this.PANAL_Mode = eCMN_Mode.AUTOMATIC;
						break;
				}
			}

			//ファイルからデータを読み出して変数に格納する --------------------【終わり】

			//終了時処理
			cns = new cCMN_NcSamplingResult(cCMN_NcSamplingResult.eSummaryResult.OK, String.Empty, br, 0);

			return cns;
		}

	}//End of Class

}//End of Namespace
