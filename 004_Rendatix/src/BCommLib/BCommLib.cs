/*
 * Gives a host program one object for talking to a CNC over a serial or network device, moving
 * files, folders, PLC registers, the clock, work coordinate offsets and macro variables. Config
 * builds the device and Open connects it. After that, each command method fills a fresh
 * cBCommProtocolCommand (command code, name, body flags, stream), passes it to CommDevice.Transfer
 * and copies its ResponseCode into the caller's cause. The offset and macro methods build on
 * Receive and Send: they download SYSC99 to pick the unit and file number, download the data file
 * into the working folder as a .TMP file, read or edit it, upload an edited _TRN copy under the
 * original remote name, and delete the .TMP files. When these helpers fail, SetCauseOpt puts a
 * step number in the hundreds of cause and SetCauseRc adds the device response code to it.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Runtime.InteropServices;
using Rendatix.BComm;
using Rendatix.FILES;
using System.Globalization;

namespace Rendatix.BCommLib
{
    [ClassInterfaceAttribute(ClassInterfaceType.AutoDual)]
    public class BCommLib : IBCommLib
    {
        #region 定数・列挙型
        /// <summary>
        /// Returned unchanged by the VERSION property.
        /// </summary>
        private const string _VERSION = "02.10x";
        /// <summary>
        /// Lifecycle gate: None after construction, Configured after a Config call that recognises
        /// the device type, Opend after an Open that the device reports as OK. Every Transfer-based
        /// command method returns NotOpend unless the stage is Opend.
        /// </summary>
        private enum eStage
        {
            None,
            Configured,
            Opend,
        }

        /// <summary>
        /// Sentinel axis value accepted alongside 1 to 6 by the offset methods. It selects all six
        /// axes at once: CncWrzofs then writes data[0] through data[5] to axes 1 through 6.
        /// </summary>
        private const int _ALL_AXES = -1;

        /// <summary>
        /// Extension of the local working files named from these constants. CleanWorkingFolder
        /// deletes every file matching *.TMP in the working folder's top level, including files
        /// this class did not create.
        /// </summary>
        private const string FN_EXT = ".TMP";
        /// <summary>
        /// Suffix for the edited copy that CncWrzofs and CncWrmacro upload. For example, base name
        /// POSNM1 is saved locally as POSNM1_TRN.TMP but sent under the remote name POSNM1.
        /// </summary>
        private const string FN_TRN = "_TRN";
        /// <summary>
        /// Remote name of the system variable file that the two preparation helpers download first
        /// to learn the current unit and the file numbers.
        /// </summary>
        private const string FN_SYSC99 = "SYSC99";
        private const string FN_POSN = "POSN";
        private const string FN_MCRN = "MCRN";
        #endregion

        #region クラス
        /// <summary>
        /// Carries one work coordinate request or write. datano is checked against 0 to 54, and
        /// type is either ALL_AXES or an axis number from 1 to 6. data starts with MAX_AXIS
        /// elements; CncWrzofs reads all six when type is ALL_AXES and only data[0] otherwise.
        /// </summary>
        public class IODBZOFS
        {
            /// <summary>
            /// ワーク座標系設定番号　0:基準ワーク座標系、1-6:外部ワーク座標系、7-54:追加ワーク座標系
            /// </summary>
            public int datano;
            /// <summary>
            /// 座標系軸番号　1-6:各軸
            /// </summary>
            public int type;
            /// <summary>
            /// ワーク座標系設定値配列
            /// </summary>
            public double[] data;
            /// <summary>
            /// ワーク座標系設定値配列アクセス　0:X軸～5:C軸
            /// </summary>
            private int _MAX_AXIS = 6;
            /// <summary>
            /// Read-only count used to size data in the constructor.
            /// </summary>
            public int MAX_AXIS
            {
                get
                {
                    return _MAX_AXIS;
                }
            }
            /// <summary>
            /// Allocates the six-element value array and sets every element to 0.
            /// </summary>
            public IODBZOFS()
            {
                data = new double[_MAX_AXIS];
                for (int i = 0; i < data.Length; i++)
                {
                    data[i] = 0;
                }
            }
        }

        /// <summary>
        /// CNC変数（#900から999のみ）
        /// </summary>
        public class ODBM
        {
            /// <summary>
            /// 変数番号
            /// </summary>
            public int datano;
            /// <summary>
            /// 変数データ値
            /// </summary>
            public double mcr_val;
            /// <summary>
            /// #900から999の場合は「true」、それ以外は「false」
            /// </summary>
            public bool nul_val;

            /// <summary>
            /// Defaults used until CncRdmacro overwrites the value and flag from the downloaded
            /// macro file.
            /// </summary>
            public ODBM()
            {
                mcr_val = 0;
                nul_val = true;
            }
        }

        /// <summary>
        /// PMCアドレス情報
        /// </summary>
        public class IODBPMC
        {
            // PMCアドレスの型
            public enum TYPEA
            {
                X , //入力シグナル
                Y , //出力シグナル
                BX , //入力拡張シグナル
                BY , //出力拡張シグナル
                BDX , //入力拡張シグナル
                BDY,  //出力拡張シグナル
                M, //内部リレー
                D, //データ
                LM0 , //ラダー
                LM1 , //ラダー
                LM2 , //ラダー
                LM3 , //ラダー
                LD0 , //ラダー
                LD1 , //ラダー
                LD2 , //ラダー
                LD3, //ラダー
                LTV0, //ラダー
                LTV1, //ラダー
                LTV2, //ラダー
                LTV3, //ラダー
                LTP0, //ラダー
                LTP1, //ラダー
                LTP2, //ラダー
                LTP3, //ラダー
                LCV0, //ラダー
                LCV1, //ラダー
                LCV2, //ラダー
                LCV3, //ラダー
                LCP0, //ラダー
                LCP1, //ラダー
                LCP2, //ラダー
                LCP3, //ラダー
            }
            // PMCアドレスのデータ型
            public enum TYPED
            {
                BIT,
                INT,
            }
            public TYPEA type_a; //PMCアドレスの型
            public TYPED type_d; //PMCアドレスのデータ型
            public int datano_s; //PMCアドレス番号（開始）
            public int datano_e; //PMCアドレス番号（終了）
            public int data_count; //PMCアドレスデータ数
            public int[] data; //PMCアドレスデータ配列
            /// <summary>
            /// PMCアドレス情報
            /// </summary>
            public IODBPMC()
            {
                // data stays null with this constructor. PmcRdpmcrng allocates its own array, but
                // PmcWrpmcrng needs data to be set with exactly datano_e - datano_s + 1 elements.
                data_count = 0;
            }
            /// <summary>
            /// PMCアドレス情報
            /// </summary>
            /// <param name="data_count">データ数</param>
            public IODBPMC(int data_count)
            {
                // Allocates data_count zeroed elements; a negative count makes the array creation
                // throw OverflowException.
                data = new int[data_count];
                this.data_count = data_count;
            }
        }
        #endregion

        #region データメンバ
        /// <summary>
        /// Checked by every command method; see eStage for the transitions.
        /// </summary>
        private eStage Stage;
        /// <summary>
        /// Null until Config succeeds; Open, Close and all Transfer calls go through it.
        /// </summary>
        private cBCommDeviceBase CommDevice;
        /// <summary>
        /// Replaced by a new object on each command, so after a call it holds only that call's
        /// settings and ResponseCode.
        /// </summary>
        private cBCommProtocolCommand CommProtocolCommand;
        /// <summary>
        /// Set by Config even when the device type is rejected. Open checks that it exists, and the
        /// file-based helpers create, read and delete their .TMP files in it.
        /// </summary>
        private string WorkingFolder;
        #endregion

        #region メソッド
        /// <summary>
        /// Starts in stage None, so Open returns OpenError until Config has succeeded.
        /// </summary>
        public BCommLib()
        {
            this.Stage = eStage.None;
        }

        /// <summary>
        /// Short form that passes true, 10000 and true as the crlf, timeout and checksum arguments
        /// of the device constructors. An unknown Device value or a constructor exception returns
        /// ParameterError and leaves Stage and CommDevice as they were.
        /// </summary>
        public Result Config(Device dev, string port_ip, int port_rate, string WorkingFolder)
        {
            Result rc = Result.OK;

            this.WorkingFolder = WorkingFolder;

            // Exceptions thrown by the device constructors, for example from a port or address
            // they reject, are reported as ParameterError instead of propagating.
            try
            {
                switch (dev)
                {
                    case Device.Serial:
                        this.CommDevice = new cBCommSerial(port_ip, port_rate, true, 10000, true);
                        this.Stage = eStage.Configured;
                        break;
                    case Device.Network:
                        this.CommDevice = new cBCommNetwork(port_ip, port_rate, true, 10000, true);
                        this.Stage = eStage.Configured;
                        break;
                    default:
                        rc = Result.ParameterError;
                        break;
                }
            }
            catch
            {
                rc = Result.ParameterError;
            }

            return rc;
        }
        /// <summary>
        /// Full form of Config whose crlf, timeout and EnableCheckSum values go straight to the
        /// device constructor. Success and failure work the same way as in the short form.
        /// </summary>
        public Result Config(Device dev, string port_ip, int port_rate, bool crlf, int timeout, bool EnableCheckSum, string WorkingFolder)
        {
            Result rc = Result.OK;

            this.WorkingFolder = WorkingFolder;

            try
            {
                switch (dev)
                {
                    case Device.Serial:
                        this.CommDevice = new cBCommSerial(port_ip, port_rate, crlf, timeout, EnableCheckSum);
                        this.Stage = eStage.Configured;
                        break;
                    case Device.Network:
                        this.CommDevice = new cBCommNetwork(port_ip, port_rate, crlf, timeout, EnableCheckSum);
                        this.Stage = eStage.Configured;
                        break;
                    default:
                        rc = Result.ParameterError;
                        break;
                }
            }
            catch
            {
                rc = Result.ParameterError;
            }

            return rc;
        }

        /// <summary>
        /// Returns the constant 100 without touching the device or stage.
        /// </summary>
        public int Test()
        {
            return (100);
        }

        /// <summary>
        /// The working folder is checked first, so a missing folder reports NoWorkingFolder even
        /// before Config has run. Calling Open again after it succeeded returns OpenError, because
        /// the stage is then Opend rather than Configured.
        /// </summary>
        public Result Open()
        {
            if (!this.CheckWorkingFolder())
            {
                return (Result.NoWorkingFolder);
            }

            if (this.Stage != eStage.Configured)
            {
                return (Result.OpenError);
            }
            Result ret = this.CommDevice.Open();
            // The stage advances only when the device reports OK, so a failed open leaves the
            // object Configured and Open can be retried.
            if (ret == Result.OK)
            {
                this.Stage = eStage.Opend;
            }
            return(ret);
        }

        /// <summary>
        /// Swallows every exception, including the NullReferenceException raised when Config never
        /// created a device. Stage is left unchanged.
        /// </summary>
        public void Close()
        {
            try
            {
                this.CommDevice.Close();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Exposes the -1 sentinel so callers can pass it as the axis argument of CncRdzofs or as
        /// IODBZOFS.type.
        /// </summary>
        public int ALL_AXES
        {
            get { return(_ALL_AXES); }
        }
        public string VERSION
        {
            get { return (_VERSION); }
        }

        /// <summary>
        /// Prefixes a two-digit step number to a text code; for example, step 3 with rc "E1" gives
        /// "03E1".
        /// </summary>
        private string MakeCause(int step, string rc)
        {
            return (step.ToString("00") + rc);
        }
        /// <summary>
        /// Directory.Exists returns false for a null, empty or invalid path. Any exception is also
        /// turned into false, so callers only see a yes or no answer.
        /// </summary>
        private bool CheckWorkingFolder()
        {
            bool ret = true;
            try
            {
                if (!Directory.Exists(this.WorkingFolder))
                {
                    ret = false;
                }
            }
            catch
            {
                ret = false;
            }
            return(ret);
        }
        /// <summary>
        /// Stops at the first file that cannot be deleted and returns false; files after it in the
        /// list stay in place. A missing or null working folder makes GetFiles throw, which also
        /// yields false.
        /// </summary>
        private bool CleanWorkingFolder()
        {
            bool ret = true;
            try
            {
                // Only the top level of the working folder is searched, and only names ending in
                // the .TMP extension match.
                string[] fns = Directory.GetFiles(this.WorkingFolder , "*" + BCommLib.FN_EXT);
                foreach (string fn in fns)
                {
                    File.Delete(fn);
                }
            }
            catch
            {
                ret = false;
            }
            return (ret);
        }

        #region Directory Command Related APIs 
        /// <summary>
        /// 指定した名称のファイルを受信を行います。
        /// </summary>
        /// <param name="FileName">ファイル名称</param>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">
        /// 結果の詳細(失敗の場合)
        ///     1桁目: 再送達点を表します。【01×02: Control response timeout】
        ///     2桁目: 再送達点を表します。【01×02: NAK受信】
        ///     3桁目: 再送達点を表します。【01×02: 符号エラー検出】
        /// </param>
        /// <returns>結果</returns>
        public Result Receive(string FileName, Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return(Result.NotOpend);
            }

            // Downloads the named file as text with LOD: the request has no body and the response
            // body is written into the caller's stream. The caller owns that stream and must
            // position and close it.
            this.CommProtocolCommand = new cBCommProtocolCommand();
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.LOD;
            this.CommProtocolCommand.FileName = FileName;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            // cause is taken from ResponseCode whatever ret is, so a successful transfer can still
            // leave a nonzero code for the caller to inspect.
            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// 指定した名称のファイルをバイナリで受信を行います。
        /// </summary>
        /// <param name="FileName">ファイル名称</param>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">
        /// 結果の詳細(失敗の場合)
        ///     1桁目: 再送達点を表します。【01×02: Control response timeout】
        ///     2桁目: 再送達点を表します。【01×02: NAK受信】
        ///     3桁目: 再送達点を表します。【01×02: 符号エラー検出】
        /// </param>
        /// <returns>結果</returns>
        public Result BinReceive(string FileName, Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // Same as Receive except that the command is LODBIN and the Binary flag is set.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.LODBIN;
            this.CommProtocolCommand.FileName = FileName;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = true;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// 指定した名称でファイルを送信を行います。
        /// </summary>
        /// <param name="FileName">ファイル名称</param>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">
        /// 結果の詳細(失敗の場合)
        ///     1桁目: 再送達点を表します。【01×02: 符号エラー検出】
        ///     2桁目: 再送達点を表します。【01×02: NAK受信】
        ///     3桁目: 再送達点を表します。【01×02: Control response timeout】
        ///     5桁目から5桁まで: エラーコード
        /// </param>
        /// <returns>結果</returns>
        public Result Send(string FileName, Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return(Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // Uploads with SAV: the request carries a body read from TargetStream and no response
            // body is expected. CncWrzofs and CncWrmacro pass a FileStream opened on their _TRN
            // file here.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.SAV;
            this.CommProtocolCommand.FileName = FileName;
            this.CommProtocolCommand.CmmandBodyExist = true;
            this.CommProtocolCommand.ResponseBodyExist = false;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// 指定した名称でファイルをバイナリで送信を行います。
        /// </summary>
        /// <param name="FileName">ファイル名称</param>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">
        /// 結果の詳細(失敗の場合)
        ///     1桁目: 再送達点を表します。【01×02: 符号エラー検出】
        ///     2桁目: 再送達点を表します。【01×02: NAK受信】
        ///     3桁目: 再送達点を表します。【01×02: Control response timeout】
        ///     5桁目から5桁まで: エラーコード
        /// </param>
        /// <returns>結果</returns>
        public Result BinSend(string FileName, Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // Binary counterpart of Send, using SAVBIN with the Binary flag set.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.SAVBIN;
            this.CommProtocolCommand.FileName = FileName;
            this.CommProtocolCommand.CmmandBodyExist  = true;
            this.CommProtocolCommand.ResponseBodyExist = false;
            this.CommProtocolCommand.Binary = true;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// 指定した名称のファイルを削除を行います。
        /// </summary>
        /// <param name="FileName">ファイル名称</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result Delete(string FileName, out int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            // Neither a body nor a stream is set, so the command object keeps its default
            // TargetStream. Unlike most methods here, cause is an out parameter, so callers need
            // not initialise it.
            this.CommProtocolCommand = new cBCommProtocolCommand();
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.DEL;
            this.CommProtocolCommand.FileName = FileName;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = false;
            this.CommProtocolCommand.Binary = false;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// CNCからファイル名の一覧の引き出しを行います。
        /// </summary>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result RequestDirectory(Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // Requests the file name list with DRQALL. FileName is empty because the command takes
            // no name, and the list text arrives in TargetStream.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.DRQALL;
            this.CommProtocolCommand.FileName = string.Empty;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// 全サブフォルダーの全ファイルの詳細情報の取得を行います。
        /// </summary>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result RequestDirectory2(Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // Same request shape as RequestDirectory but with DRQALAL, which returns details for
            // all subfolders.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.DRQALAL;
            this.CommProtocolCommand.FileName = string.Empty;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// 現在フォルダのパスの取得を行います。
        /// </summary>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result GetCurrentFolder(Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // FLDPWD takes no name; the current folder path is written into TargetStream.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.FLDPWD;
            this.CommProtocolCommand.FileName = string.Empty;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// フォルダーの一覧の取得を行います。
        /// </summary>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result GetFolderList(Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // FLDDRQ takes no name; the folder list is written into TargetStream.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.FLDDRQ;
            this.CommProtocolCommand.FileName = string.Empty;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// 指定名称のフォルダーへの移動を行います。
        /// </summary>
        /// <param name="FolderName">フォルダー名称</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result ChangeFolder(string FolderName, ref int cause)
        {
            // ret starts as OtherError so that any exception inside the try, for example the
            // ArgumentNullException Encoding.GetBytes throws for a null FolderName, is returned as
            // OtherError.
            Result ret = Result.OtherError;
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            MemoryStream TargetStream = null;

            try
            {
                // Unlike file commands, the folder name travels as the request body rather than in
                // FileName. Encoding.ASCII turns each non-ASCII character into '?'.
                TargetStream = new MemoryStream(Encoding.ASCII.GetBytes(FolderName));
                this.CommProtocolCommand = new cBCommProtocolCommand();
                this.CommProtocolCommand.Command =  cBCommProtocolCommand.eBCommCommand.FLDCHG;
                this.CommProtocolCommand.FileName = string.Empty;
                this.CommProtocolCommand.CmmandBodyExist = true;
                this.CommProtocolCommand.ResponseBodyExist = false;
                this.CommProtocolCommand.Binary = false;
                this.CommProtocolCommand.TargetStream = TargetStream;

                ret = this.CommDevice.Transfer(this.CommProtocolCommand);
                cause = this.CommProtocolCommand.ResponseCode;
            }
            catch 
            {
            }
            finally
            {
                // The MemoryStream built for the body is owned by this method, so it is closed
                // here whether or not Transfer succeeded.
                if (TargetStream != null)
                {
                    try
                    {
                        TargetStream.Close();
                    }
                    catch
                    {
                    }
                }
            }

            return (ret);
        }
        /// <summary>
        /// 指定名称のフォルダーの作成を行います。
        /// </summary>
        /// <param name="FolderName">フォルダー名称</param>
        /// <param name="cause">>結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result MakeFolder(string FolderName, ref int cause)
        {
            // Same pattern as ChangeFolder, with FLDMAKE: the name goes in the body and any
            // exception is reported as OtherError.
            Result ret = Result.OtherError;
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            MemoryStream TargetStream = null;

            try
            {
                TargetStream = new MemoryStream(Encoding.ASCII.GetBytes(FolderName));
                this.CommProtocolCommand = new cBCommProtocolCommand();
                this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.FLDMAKE;
                this.CommProtocolCommand.FileName = string.Empty;
                this.CommProtocolCommand.CmmandBodyExist = true;
                this.CommProtocolCommand.ResponseBodyExist = false;
                this.CommProtocolCommand.Binary = false;
                this.CommProtocolCommand.TargetStream = TargetStream;

                ret = this.CommDevice.Transfer(this.CommProtocolCommand);
                cause = this.CommProtocolCommand.ResponseCode;
            }
            catch 
            {
            }
            finally
            {
                if (TargetStream != null)
                {
                    try
                    {
                        TargetStream.Close();
                    }
                    catch
                    {
                    }
                }
            }

            return (ret);
        }
        /// <summary>
        /// 指定名称のフォルダーの削除を行います。
        /// </summary>
        /// <param name="FolderName">フォルダー名称</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result DeleteFolder(string FolderName, ref int cause)
        {
            // Same pattern as ChangeFolder, with FLDDEL: the name goes in the body and any
            // exception is reported as OtherError.
            Result ret = Result.OtherError;
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            MemoryStream TargetStream = null;

            try
            {
                TargetStream = new MemoryStream(Encoding.ASCII.GetBytes(FolderName));
                this.CommProtocolCommand = new cBCommProtocolCommand();
                this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.FLDDEL;
                this.CommProtocolCommand.FileName = string.Empty;
                this.CommProtocolCommand.CmmandBodyExist = true;
                this.CommProtocolCommand.ResponseBodyExist = false;
                this.CommProtocolCommand.Binary = false;
                this.CommProtocolCommand.TargetStream = TargetStream;

                ret = this.CommDevice.Transfer(this.CommProtocolCommand);
                cause = this.CommProtocolCommand.ResponseCode;
            }
            catch 
            {
            }
            finally
            {
                if (TargetStream != null)
                {
                    try
                    {
                        TargetStream.Close();
                    }
                    catch
                    {
                    }
                }
            }

            return (ret);
        }
        /// <summary>
        /// 全ファイル名称と、そのファイルサイズの取得を行います。
        /// </summary>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result GetDirectoryDetail(Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // DRQPRAL takes no name and returns every file name with its size in TargetStream.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.DRQPRAL;
            this.CommProtocolCommand.FileName = string.Empty;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        #endregion

        #region CNC I/O DATABASE Request and Rewrite Commands
        /// <summary>
        /// 指定した入力/出力信号の、入出力状態の確認を行います。
        /// </summary>
        /// <param name="SignalName">入力/出力信号名称</param>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result GetSignalStatus(string SignalName, Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // The signal name goes in the FileName field; the status text comes back in
            // TargetStream.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.IOCREF;
            this.CommProtocolCommand.FileName = SignalName;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// 現在時刻の読み出しを行います。
        /// </summary>
        /// <param name="dt">CNCの現在時刻</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result ReadDate(ref DateTime dt, ref int cause)
        {
                // On success dt receives the CNC clock. On any failure dt keeps the caller's
                // value, and cause holds the device ResponseCode once Transfer has run.
                cause = 0;  // 結果詳細クリア

                if (this.Stage != eStage.Opend)
                {
                    return (Result.NotOpend);
                }

                try
                {
                    this.CommProtocolCommand = new cBCommProtocolCommand();
                    this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.REDDATE;
                    this.CommProtocolCommand.FileName = string.Empty;
                    this.CommProtocolCommand.CmmandBodyExist = false;
                    this.CommProtocolCommand.ResponseBodyExist = true;
                    this.CommProtocolCommand.Binary = false;
                    // The response lands in a private MemoryStream that the finally block closes,
                    // so the caller never sees the raw text.
                    this.CommProtocolCommand.TargetStream = new MemoryStream();

                    Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
                    cause = this.CommProtocolCommand.ResponseCode;
                    if (ret == Result.OK)
                    {
                        // The reply must be exactly 14 bytes: positions 0-3 year, 4-5 month, 6-7
                        // day, 8-9 hour, 10-11 minute, 12-13 second.
                        char[] cFR = new char[14];
                        // Any other length gives ProtocolError even though Transfer returned OK.
                        if (this.CommProtocolCommand.TargetStream.Length == cFR.Length)
                        {
                            // Rewinds the stream, because Transfer left its position at the end of
                            // the written data.
                            this.CommProtocolCommand.TargetStream.Seek(0, System.IO.SeekOrigin.Begin);
                            for (int i = 0; i < cFR.Length; i++)
                            {
                                // Each byte becomes one char unchanged, so the reply is read as
                                // single-byte text.
                                cFR[i] = System.Convert.ToChar(this.CommProtocolCommand.TargetStream.ReadByte());
                            }
                            // The six loops below slice the 14 chars into year, month, day, hour,
                            // minute and second strings by fixed position.
                            string yy = string.Empty;
                            for (int i = 0; i < 4; i++)
                            {
                                yy += cFR[i];
                            }
                            string MM = string.Empty;
                            for (int i = 4; i < 6; i++)
                            {
                                MM += cFR[i];
                            }
                            string dd = string.Empty;
                            for (int i = 6; i < 8; i++)
                            {
                                dd += cFR[i];
                            }
                            string hh = string.Empty;
                            for (int i = 8; i < 10; i++)
                            {
                                hh += cFR[i];
                            }
                            string mm = string.Empty;
                            for (int i = 10; i < 12; i++)
                            {
                                mm += cFR[i];
                            }
                            string ss = string.Empty;
                            for (int i = 12; i < 14; i++)
                            {
                                ss += cFR[i];
                            }
                            try
                            {
                                // The pieces are joined as "yyyy/MM/dd hh:mm:ss" and parsed with
                                // the ja-JP culture, which reads that slash-separated order.
                                // Non-digit or out-of-range fields throw and are reported as
                                // OtherError.
                                System.Globalization.CultureInfo JaJP = new CultureInfo("ja-JP");
                                dt = DateTime.Parse(yy + "/" + MM + "/" + dd + " " + hh + ":" + mm + ":" + ss, JaJP);
                            }
                            catch
                            {
                                return (Result.OtherError);
                            }
                        }
                        else
                        {
                            return (Result.ProtocolError);
                        }

                    }

                    return (ret);
                }
                finally
                {
                    // Runs after every path inside the try, including the early returns. An
                    // exception from Transfer still propagates after the stream is closed.
                    try
                    {
                        this.CommProtocolCommand.TargetStream.Close();
                    }
                    catch
                    {
                    }
                }
        }
        /// <summary>
        /// PMCレジスタデータを読みだします。
        /// </summary>
        /// <param name="PlcSignal">シグナル名称　例「X    0000」「D    9999」「D-RNG0100」</param>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result ReadPlcData(string PlcSignal, Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // PlcSignal goes in the FileName field, and the register value comes back as text in
            // TargetStream. PmcRdpmcrng builds these names with PmcRdpmcrngCnvSignalStr.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.REDPLCD;
            this.CommProtocolCommand.FileName = PlcSignal;
            this.CommProtocolCommand.CmmandBodyExist = false;
            this.CommProtocolCommand.ResponseBodyExist = true;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        /// <summary>
        /// PMCレジスタデータを書き込みます。
        /// </summary>
        /// <param name="PlcSignal">シグナル名称　例「X    0000」「D    9999」「D-RNG0100」</param>
        /// <param name="TargetStream">ストリーム</param>
        /// <param name="cause">>結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result WritePlcData(string PlcSignal, Stream TargetStream, ref int cause)
        {
            cause = 0;  // 結果詳細クリア

            if (this.Stage != eStage.Opend)
            {
                return (Result.NotOpend);
            }

            this.CommProtocolCommand = new cBCommProtocolCommand();
            // Writes one register with WRTPLCD: the new value is the request body read from
            // TargetStream, and PlcSignal names the register.
            this.CommProtocolCommand.Command = cBCommProtocolCommand.eBCommCommand.WRTPLCD;
            this.CommProtocolCommand.FileName = PlcSignal;
            this.CommProtocolCommand.CmmandBodyExist = true;
            this.CommProtocolCommand.ResponseBodyExist = false;
            this.CommProtocolCommand.Binary = false;
            this.CommProtocolCommand.TargetStream = TargetStream;

            Result ret = this.CommDevice.Transfer(this.CommProtocolCommand);
            cause = this.CommProtocolCommand.ResponseCode;

            return (ret);
        }
        #endregion

        #region Special Commands
        /// <summary>
        /// 特殊コマンド「CRQSPC」　ファイル読み込み「LOD」により、指定ファイルの指定行/指定ブロックにおける、指定フィールドの値を引き出します。
        /// </summary>
        /// <param name="FileName">ファイル名称</param>
        /// <param name="Symbol">行頭の文字。行の先頭の1文字あるいは2文字。</param>
        /// <param name="ItemPos">フィールドの位置。自分が見たい値が、自分の見たい行で、左から数えて何個目か、の、個数。</param>
        /// <param name="Value">抽出結果</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result GetSpecificFieldValue(string FileName, string Symbol, int ItemPos, out string Value, ref int cause)
        {
            // Downloads FileName into a temporary file, parses it with cFILES_Generic and returns
            // in Value the ItemPos-th field of the line that starts with Symbol.
            Result ret;

            //このライブラリ関数が内部で使用する一時ファイルを作る。
            FileStream fs = null;
            // The local copy is named after the remote file plus ".tmp", inside the working
            // folder.
            string TempFile = Path.Combine(this.WorkingFolder, FileName + ".tmp");

            cause = 0;
            // Value is empty unless the field lookup below succeeds.
            Value = string.Empty;

            //ファイルが作成できない場合、ここでリターン
            try
            {
                // FileMode.Create truncates a leftover copy from an earlier call.
                fs = new FileStream(TempFile, FileMode.Create);
            }
            catch
            {
                // Step 1 with cause 0 gives cause 100.
                cause = this.SetCauseOpt(cause, 1);
                return (Result.FileAccessError);
            }

            //１．ファイルをダウンロード
            ret = this.Receive(FileName, fs, ref cause);
            // Receive resets cause and then sets it to the device response code, so any failure
            // code below is added on top of that value.
            fs.Close(); //ストリーム閉じないとファイル読み込みエラーになる。

            //２．ファイル内の指定行指定ブロックから値を取得して返す
            if (ret == Result.OK)
            {
                // The file is parsed only after a successful download; a failed Receive skips
                // straight to the cleanup and its result is returned.
                cFILES_Generic file = new cFILES_Generic();
                if (file.Load(TempFile))
                {
                    // A missing line or field returns SpecificFieldError; Value then holds
                    // whatever the file object returned through its out parameter.
                    if (!file.GetSpecificFieldValue(Symbol, ItemPos, out Value))
                    {
                        return (Result.SpecificFieldError);
                    }
                }
                else
                {
                    // Keeps the last two digits of the response code and adds 200; for example,
                    // cause 5 becomes 205.
                    cause = this.SetCauseOpt(cause, 2);
                    return (Result.FileAccessError);
                }
            }

            // 一時ファイルを消す。
            if (this.CleanWorkingFolder() == false)
            {
                // A cleanup failure replaces the result, even when the download and field lookup
                // succeeded.
                return (Result.DeleteWorkingFileError);
            }
            // Here ret is OK, or the failed Receive result passed through after cleanup.
            return (ret);
        }
        #endregion

        #region CNCデータ
        /// <summary>
        /// ワーク座標系設定値を読み込みます。
        /// </summary>
        /// <param name="number">設定番号　0～54</param>
        /// <param name="axis">軸　1～6(1:X軸　2:Y軸　3:Z軸　4:A軸　5:B軸　6:C軸)</param>
        /// <param name="IODBZOFS">結果が格納される構造体</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        // P-PI-RD-016
        public Result CncRdzofs(int number, int axis, ref IODBZOFS IODBZOFS, ref int cause)
        {
            // The caller's IODBZOFS is written in place, so it must not be null. On success
            // datano, type and data reflect the request and the downloaded offset file.
            Result ret;
            string FileName = string.Empty;
            // Empty file object that CncPreparZofs loads with the downloaded offset file; GetZofs
            // then reads from it.
            cFILES_POSN FILES_POSN = new cFILES_POSN();
            int CurrUnit = 0;
            string fn_posn = string.Empty;

            cause = 0;  // 結果詳細クリア

            //引数チェック
            if (number < 0 || number > 54)
            {
                // Setting numbers outside 0 to 54 are rejected before any transfer takes place.
                return (Result.NumberError);
            }
            // Only -1 (all axes) and 1 to 6 pass; for example, axis 0 or 7 returns AxisError.
            if (axis != _ALL_AXES && (axis < 1 || axis > 6))
            {
                return (Result.AxisError);
            }

            //ダウンロード・ファイル読み込みまで
            ret = this.CncPreparZofs(ref cause, FILES_POSN, ref CurrUnit, ref fn_posn);
            // Preparation failures return their own Result and cause, with steps 1 to 6 in the
            // hundreds place. Any .TMP files already downloaded stay in the working folder until
            // the next clean.
            if (ret != Result.OK)
            {
                return (ret);
            }

            //ワーク座標系補正量抽出
            IODBZOFS.datano = number;
            // The data array is passed by ref, so GetZofs may fill it in place or replace it.
            IODBZOFS.type = axis;
            if (FILES_POSN.GetZofs(number, axis, ref IODBZOFS.data) == false)
            {
                // Step 7 keeps the last two digits of cause; for example, cause 0 becomes 700.
                cause = this.SetCauseOpt(cause, 7);
                return (Result.FileAccessError);
            }

            // 一時ファイルを消す。
            if (this.CleanWorkingFolder() == false)
            {
                // Step 8 marks a failed cleanup after a successful read, for example cause 0
                // becoming 800.
                cause = this.SetCauseOpt(cause, 8);
                return (Result.DeleteWorkingFileError);
            }
            return (ret);
        }

        // P-PI-RD-019
        /// <summary>
        /// ワーク座標系設定値を読み込みます。
        /// </summary>
        /// <returns>成功:IODBZOFS.data、失敗:IODBZOFS.data[0]にエラー値</returns>
        public double[] CncRdzofs2()
        {
            // Fixes setting number 1 and all axes and returns the six values, with data[0] also
            // serving as the status channel. The argument checks below run on these fixed values.
            int number = 1;
            int axis = _ALL_AXES;
            Result ret;
            string FileName = string.Empty;
            IODBZOFS IODBZOFS = new IODBZOFS();
            cFILES_POSN FILES_POSN = new cFILES_POSN();
            int CurrUnit = 0;
            string fn_posn = string.Empty;
            int cause = 0;  // 結果詳細クリア

            //引数チェック
            if (number < 0 || number > 54)
            {
                // Status codes overwrite data[0]: -1 and -2 for argument errors, the Result cast
                // to int for a failed preparation, -4 for a failed extraction and -5 for a failed
                // cleanup.
                IODBZOFS.data[0] = -1;
                return(IODBZOFS.data);
            }
            if (axis != _ALL_AXES && (axis < 1 || axis > 6))
            {
                IODBZOFS.data[0] = -2;
                return (IODBZOFS.data);
            }

            //ダウンロード・ファイル読み込みまで
            ret = this.CncPreparZofs(ref cause, FILES_POSN, ref CurrUnit, ref fn_posn);
            if (ret != Result.OK)
            {
                // The numeric value of the Result enum is stored as a double in the first element.
                IODBZOFS.data[0] = (int)ret;
                return (IODBZOFS.data);
            }

            //ワーク座標系補正量抽出
            IODBZOFS.datano = number;
            IODBZOFS.type = axis;
            if (FILES_POSN.GetZofs(number, axis, ref IODBZOFS.data) == false)
            {
                // cause here is a local variable, so the step code never reaches the caller.
                cause = this.SetCauseOpt(cause, 7);
                IODBZOFS.data[0] = -4;
                return (IODBZOFS.data);
            }

            // 一時ファイルを消す。
            if (this.CleanWorkingFolder() == false)
            {
                cause = this.SetCauseOpt(cause, 8);
                IODBZOFS.data[0] = -5;
                return (IODBZOFS.data);
            }
            return (IODBZOFS.data);
        }

        // P-PI-RD-019
        /// <summary>
        /// ワーク座標系設定値を読み込みます。
        /// 参照渡しされた配列のdata[0],[1],[2]にワーク座標系設定値を格納する。
        /// </summary>
        /// <param name="data">ワーク座標系設定値の結果が格納される配列</param>
        /// <returns>結果</returns>
        public int CncRdzofs3(ref double[] data)
        {
            // Reads setting number 1 for all axes and copies only the first three values into the
            // caller's array. data must therefore be non-null and hold at least three elements.
            Result ret;
            int number = 1;
            int axis = _ALL_AXES;
            string FileName = string.Empty;
            IODBZOFS IODBZOFS = new IODBZOFS();
            cFILES_POSN FILES_POSN = new cFILES_POSN();
            int CurrUnit = 0;
            string fn_posn = string.Empty;
            int cause = 0;  // 結果詳細クリア

            //引数チェック
            if (number < 0 || number > 54)
            {
                return (-1);
            }
            if (axis != _ALL_AXES && (axis < 1 || axis > 6))
            {
                return (-2);
            }

            //ダウンロード・ファイル読み込みまで
            ret = this.CncPreparZofs(ref cause, FILES_POSN, ref CurrUnit, ref fn_posn);
            if (ret != Result.OK)
            {
                // Every preparation failure collapses to -3, so the specific Result from
                // CncPreparZofs is not passed on.
                return (-3);
            }

            //ワーク座標系補正量抽出
            IODBZOFS.datano = number;
            IODBZOFS.type = axis;
            if (FILES_POSN.GetZofs(number, axis, ref IODBZOFS.data) == false)
            {
                cause = this.SetCauseOpt(cause, 7);
                return (-4);
            }

            // 一時ファイルを消す。
            if (this.CleanWorkingFolder() == false)
            {
                cause = this.SetCauseOpt(cause, 8);
                return (-5);
            }

            // The caller's array is written only after extraction and cleanup have both succeeded;
            // every failure path leaves it untouched.
            data[0] = IODBZOFS.data[0];
            data[1] = IODBZOFS.data[1];
            data[2] = IODBZOFS.data[2];
            // Success returns 0, distinct from the failure codes -1 to -5.
            return (0);
        }

        /// <summary>
        /// ワーク座標系設定値を書き込みます。
        /// </summary>
        /// <param name="IODBZOFS">構造体</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        // P-PI-WR-020
        public Result CncWrzofs(IODBZOFS IODBZOFS, ref int cause)
        {
            // rc receives the response code of the upload, separately from cause.
            int rc = 0;
            Result ret;
            int CurrUnit = 0;
            cFILES_POSN FILES_POSN = new cFILES_POSN();
            int j = 0;
            string fn_posn = string.Empty;

            cause = 0;  // 結果詳細クリア

            // Same range rules as CncRdzofs: setting numbers 0 to 54, and a type of either -1 or
            // an axis from 1 to 6.
            if (IODBZOFS.datano < 0 || IODBZOFS.datano > 54)
            {
                return (Result.NumberError);
            }
            if (IODBZOFS.type != _ALL_AXES && (IODBZOFS.type < 1 || IODBZOFS.type > 6))
            {
                return (Result.AxisError);
            }

            //ダウンロード・ファイル読み込みまで
            ret = this.CncPreparZofs(ref cause, FILES_POSN, ref CurrUnit, ref fn_posn);
            // The offset file must be downloaded and loaded first, because the new values are
            // patched into it and the whole file is uploaded again.
            if (ret != Result.OK)
            {
                return (ret);
            }

            //ワーク座標系補正量設定
            if (IODBZOFS.type == _ALL_AXES)
            {
                // j walks data from index 0 while i walks axes 1 to 6, so data must hold at least
                // six values when all axes are written.
                j = 0;
                for (int i = 1; i <= 6; i++)
                {
                    // CurrUnit comes from SYSC99, so the value is written in the same unit system
                    // as the downloaded file.
                    FILES_POSN.SetG54Value(IODBZOFS.datano, i, IODBZOFS.data[j++] , CurrUnit);
                }
            }
            else
            {
                // A single axis always takes its value from data[0]; for example, type 3 writes
                // data[0] to axis 3.
                FILES_POSN.SetG54Value(IODBZOFS.datano, IODBZOFS.type, IODBZOFS.data[0], CurrUnit);
            }

            //ワーク座標系補正量をファイルに書き込んで「―TRN」ファイルを作って、それをアップロードする。
            string TrasFile = Path.Combine(this.WorkingFolder, fn_posn + BCommLib.FN_TRN + BCommLib.FN_EXT);

            // The edited file goes to a separate _TRN.TMP path, for example POSNM1_TRN.TMP, so the
            // downloaded POSNM1.TMP stays unchanged.
            if (FILES_POSN.Save(TrasFile , true) == false)
            {
                cause = this.SetCauseOpt(cause, 7);
                return (Result.FileAccessError);
            }

            FileStream fs = null;
            try
            {
                // The file just saved is opened as the upload body for Send.
                fs = new FileStream(TrasFile, FileMode.Open);
                // The upload uses the remote name that was downloaded (fn_posn without the _TRN
                // suffix).
                ret = this.Send(fn_posn, fs, ref rc);
                if (ret != Result.OK)
                {
                    // A failed upload sets step 8 and returns the Send result, for example cause 0
                    // becoming 800.
                    cause = this.SetCauseOpt(cause, 8);
                    return (ret);
                }
            }
            catch
            {
                // Step 9 covers exceptions, such as the _TRN file failing to open.
                cause = this.SetCauseOpt(cause, 9);
                return (Result.FileAccessError);
            }
            finally
            {
                if (fs != null)
                {
                    // The stream is closed before the cleanup below, because File.Delete fails on
                    // a file that is still open on Windows.
                    fs.Close();
                }
            }



            // delete work
            if (this.CleanWorkingFolder() == false)
            {
                // Step 10 marks a failed cleanup after a successful upload.
                cause = this.SetCauseOpt(cause, 10);
                return (Result.DeleteWorkingFileError);
            }
            return (ret);
        }

        /// <summary>
        /// Shared first half of the offset methods: check and clean the working folder, download
        /// and parse SYSC99, build the offset file name from the unit and file number, then
        /// download and load that file into FILES_POSN. On success CurrUnit and fn_posn are set for
        /// the caller and both .TMP files remain in the working folder.
        /// </summary>
        private Result CncPreparZofs(ref int Cause, cFILES_POSN FILES_POSN, ref int CurrUnit, ref string fn_posn)
        {
            Result ret;
            int rc = 0;

            //カレントフォルダ・フルパス、ワーキングフォルダ・フルパス
            if (this.CheckWorkingFolder() == false)
            {
                return (Result.NoWorkingFolder);
            }
            // Stale .TMP files from earlier calls are removed before any download, so files from
            // different runs never mix.
            if (this.CleanWorkingFolder() == false)
            {
                return (Result.DeleteWorkingFileError);
            }

            //システム変数(SYSC99)ファイルダウンロード
            string fn_sysc99 = BCommLib.FN_SYSC99 + BCommLib.FN_EXT;
            FileStream fs = null;
            // SYSC99 is stored locally as SYSC99.TMP in the working folder.
            string fp_sysc99 = Path.Combine(this.WorkingFolder, fn_sysc99);
            try
            {
                // FileMode.Create truncates any existing SYSC99.TMP before the download writes
                // into it.
                fs = new FileStream(fp_sysc99, FileMode.Create);
                ret = this.Receive(BCommLib.FN_SYSC99, fs, ref rc);
                if (ret != Result.OK)
                {
                    // Step 1 plus the response code; for example, rc 12 gives 100 + 12 = 112.
                    Cause = this.SetCauseOpt(Cause, 1);
                    Cause = this.SetCauseRc(Cause, rc);
                    return (ret);
                }
            }
            catch
            {
                // Step 2 marks an exception, such as the local file failing to be created.
                Cause = this.SetCauseOpt(Cause, 2);
                return (Result.FileAccessError);
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }

            //システム変数(SYSC99)ファイル読み込み
            cFILES_SYSC99 FILES_SYSC99 = new cFILES_SYSC99();
            // Parse failures return step 3 without a response code.
            if (FILES_SYSC99.Load(fp_sysc99) == false)
            {
                Cause = this.SetCauseOpt(Cause, 3);
                return (Result.FileAccessError);
            }

            //現在単位の確認
            int j;
            if (FILES_SYSC99.GetFieldValueInt(cFILES_SYSC99.eID.CurrUnit) == 1)
            {
                CurrUnit = 1;
                j = FILES_SYSC99.GetFieldValueInt(cFILES_SYSC99.eID.DbNumWorkCod_I); //向こうから帰ってくるのは6桁
            }
            else
            {
                CurrUnit = 0;
                j = FILES_SYSC99.GetFieldValueInt(cFILES_SYSC99.eID.DbNumWorkCod_M); //向こうから帰ってくるのは6桁
            }
            // A file number of 10 is mapped to 0, so it yields the single digit "0" in the name.
            if (j == 10)
            {
                j = 0;
            }

            //ワーク座標系補正量ファイル・ダウンロード
            fn_posn =  BCommLib.FN_POSN;
            if (CurrUnit == 0)
            {
                fn_posn = fn_posn + "M";
            }
            else
            {
                fn_posn = fn_posn + "I";
            }
            // For example, CurrUnit 0 and j 3 give POSNM3, while CurrUnit 1 and j 10 give POSNI0.
            fn_posn = fn_posn + j.ToString("0");

            // The offset file is stored locally under its remote name plus .TMP, for example
            // POSNM3.TMP.
            string fp_posn = Path.Combine(this.WorkingFolder, fn_posn + BCommLib.FN_EXT);

            fs = null;
            try
            {
                fs = new FileStream(fp_posn, FileMode.Create);
                // Receive sets rc afresh, so the code from the SYSC99 download does not carry
                // over.
                ret = this.Receive(fn_posn, fs, ref rc);
                if (ret != Result.OK)
                {
                    // Step 4 plus the response code from the offset file download.
                    Cause = this.SetCauseOpt(Cause, 4);
                    Cause = this.SetCauseRc(Cause, rc);
                    return (ret);
                }
            }
            catch
            {
                // Step 5 marks an exception while creating or writing the local offset file.
                Cause = this.SetCauseOpt(Cause, 5);
                return (Result.FileAccessError);
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }

            //ワーク座標系補正量ファイル読み込み
            if (FILES_POSN.Load(fp_posn) == false)
            {
                // Step 6 marks an offset file that downloaded but could not be parsed.
                Cause = this.SetCauseOpt(Cause, 6);
                return (Result.FileAccessError);
            }

            return (Result.OK);
        }
        #endregion

        #region カスタムマクロ READ/WRITE
        /// <summary>
        /// カスタムマクロの読み込みを行います。
        /// </summary>
        /// <param name="number">変数番号　500～999(#900から999だけです)</param>
        /// <param name="ODBM">結果が格納される構造体</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result CncRdmacro(int number, ref ODBM ODBM, ref int cause)
        {
            // Accepts variable numbers 500 to 999. The caller's ODBM is written in place, so it
            // must not be null.
            Result ret;
            cFILES_MCRN FILES_MCRN = new cFILES_MCRN();
            int CurrUnit = 0;
            string fn_mcrn = string.Empty;

            cause = 0;  // 結果詳細クリア

            //引数チェック
            if (number < 500 || number > 999)
            {
                // Numbers outside 500 to 999 are rejected before any transfer takes place.
                return (Result.NumberError);
            }

            //ダウンロード・ファイル読み込みまで
            ret = this.CncPreparMacro(ref cause, FILES_MCRN, ref CurrUnit, ref fn_mcrn);
            // Preparation failures pass through with their step codes 1 to 6.
            if (ret != Result.OK)
            {
                return (ret);
            }

            //カスタムマクロ変数抽出
            ODBM.datano = number;
            // nul_val is written through the ref argument, so the value set by the ODBM
            // constructor (true) is replaced by whatever the file reports; a value that does not
            // parse leaves it true.
            ODBM.mcr_val = FILES_MCRN.GetMacroValue(number, ref ODBM.nul_val);

            // 一時ファイルを消す。
            if (this.CleanWorkingFolder() == false)
            {
                // Step 8 marks a failed cleanup after a successful read; step 7 is not used in
                // this method.
                cause = this.SetCauseOpt(cause, 8);
                return (Result.DeleteWorkingFileError);
            }
            return (ret);
        }
        /// <summary>
        /// カスタムマクロを書き込みを行います。
        /// </summary>
        /// <param name="number">変数番号　500～999(#900から999だけです)</param>
        /// <param name="mcr_val">変数データ</param>
        /// <param name="nul_val">変数#かつ900から999の場合は「true」、それ以外は「false」</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result CncWrmacro(int number, double mcr_val, bool nul_val, ref int cause)
        {
            // Downloads the current macro file, patches one variable and uploads the whole file
            // again, so every other variable keeps the value it had when downloaded.
            Result ret;
            cFILES_MCRN FILES_MCRN = new cFILES_MCRN();
            int CurrUnit = 0;
            string fn_mcrn = string.Empty;
            int rc = 0;

            cause = 0;  // 結果詳細クリア

            //引数チェック
            if (number < 500 || number > 999)
            {
                // Same 500 to 999 range as CncRdmacro.
                return (Result.NumberError);
            }

            //ダウンロード・ファイル読み込みまで
            ret = this.CncPreparMacro(ref cause, FILES_MCRN, ref CurrUnit, ref fn_mcrn);
            if (ret != Result.OK)
            {
                return (ret);
            }

            //カスタムマクロ変数設定
            FILES_MCRN.SetMacroValue(number, mcr_val, nul_val, CurrUnit);

            //カスタムマクロ変数をファイルに書き込んで「－TRN」ファイルを作って、それをアップロードする。
            string TrasFile = Path.Combine(this.WorkingFolder, fn_mcrn + BCommLib.FN_TRN + BCommLib.FN_EXT);

            // Saves the patched variables to a separate _TRN.TMP file, for example MCRNM2_TRN.TMP,
            // leaving the downloaded copy as it was.
            if (FILES_MCRN.Save(TrasFile , true) == false)
            {
                // A failed save reports step 8, for example cause 0 becoming 800.
                cause = this.SetCauseOpt(cause, 8);
                return (Result.FileAccessError);
            }

            FileStream fs = null;
            try
            {
                fs = new FileStream(TrasFile, FileMode.Open);
                // The upload uses the remote name without the _TRN suffix, matching the file that
                // was downloaded.
                ret = this.Send(fn_mcrn, fs, ref rc);
                if (ret != Result.OK)
                {
                    // Step 9 plus the Send response code; for example, rc 4 gives 904.
                    cause = this.SetCauseOpt(cause, 9);
                    cause = this.SetCauseRc(cause, rc);
                    return (ret);
                }
            }
            catch
            {
                // Step 10 marks an exception while opening or sending the _TRN file.
                cause = this.SetCauseOpt(cause, 10);
                return (Result.FileAccessError);
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }

            // 一時ファイルを消す。
            if (this.CleanWorkingFolder() == false)
            {
                // Step 11 marks a failed cleanup after a successful upload.
                cause = this.SetCauseOpt(cause, 11);
                return (Result.DeleteWorkingFileError);
            }
            return (ret);
        }

        /// <summary>
        /// Macro counterpart of CncPreparZofs. It uses the same steps 1 to 6 and the same SYSC99
        /// download, but takes the DbNumMacro fields and builds an MCRN file name, loaded into
        /// FILES_MCRN.
        /// </summary>
        private Result CncPreparMacro(ref int cause, cFILES_MCRN FILES_MCRN, ref int CurrUnit, ref string fn_mcrn)
        {
            Result ret;
            int rc = 0;

            //カレントフォルダ・フルパス、ワーキングフォルダ・フルパス
            if (this.CheckWorkingFolder() == false)
            {
                return (Result.NoWorkingFolder);
            }
            if (this.CleanWorkingFolder() == false)
            {
                return (Result.DeleteWorkingFileError);
            }

            //システム変数(SYSC99)ファイルダウンロード
            FileStream fs = null;
            // The same local SYSC99.TMP path as in the offset helper, rebuilt here on its own.
            String fp_sysc99 = Path.Combine(this.WorkingFolder, BCommLib.FN_SYSC99 + BCommLib.FN_EXT);
            try
            {
                fs = new FileStream(fp_sysc99, FileMode.Create);
                ret = this.Receive(BCommLib.FN_SYSC99, fs, ref rc);
                if (ret != Result.OK)
                {
                    cause = this.SetCauseOpt(cause, 1);
                    cause = this.SetCauseRc(cause, rc);
                    return (ret);
                }
            }
            catch
            {
                cause = this.SetCauseOpt(cause, 2);
                return (Result.FileAccessError);
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }


            //システム変数(SYSC99)ファイル読み込み
            cFILES_SYSC99 FILES_SYSC99 = new cFILES_SYSC99();
            if (FILES_SYSC99.Load(fp_sysc99) == false)
            {
                cause = this.SetCauseOpt(cause, 3);
                // Unlike the offset helper, a SYSC99 parse failure here also adds rc, which holds
                // the response code of the successful SYSC99 download.
                cause = this.SetCauseRc(cause, rc);
                return (Result.FileAccessError);
            }

            //現在単位の確認
            int j;
            if (FILES_SYSC99.GetFieldValueInt(cFILES_SYSC99.eID.CurrUnit) == 1)
            {
                CurrUnit = 1;
                // The file number comes from the macro fields rather than the work coordinate
                // fields.
                j = FILES_SYSC99.GetFieldValueInt(cFILES_SYSC99.eID.DbNumMacro_I);
            }
            else
            {
                CurrUnit = 0;
                j = FILES_SYSC99.GetFieldValueInt(cFILES_SYSC99.eID.DbNumMacro_M);
            }
            // As in the offset helper, 10 is mapped to 0 so that the name ends in a single digit.
            if (j == 10)
            {
                j = 0;
            }

            //カスタムマクロ変数ファイル・ダウンロード
            fn_mcrn = BCommLib.FN_MCRN;
            if (CurrUnit == 0)
            {
                fn_mcrn = fn_mcrn + "M";
            }
            else
            {
                fn_mcrn = fn_mcrn + "I";
            }
            // For example, CurrUnit 1 and j 10 give MCRNI0, while CurrUnit 0 and j 2 give MCRNM2.
            fn_mcrn = fn_mcrn + j.ToString("0");

            String fp_mcrn = Path.Combine(this.WorkingFolder, fn_mcrn + BCommLib.FN_EXT);

            fs = null;
            try
            {
                // The macro file is downloaded to its remote name plus .TMP, replacing any
                // leftover copy.
                fs = new FileStream(fp_mcrn, FileMode.Create);
                ret = this.Receive(fn_mcrn, fs, ref rc);
                if (ret != Result.OK)
                {
                    cause = this.SetCauseOpt(cause, 4);
                    cause = this.SetCauseRc(cause, rc);
                    return (ret);
                }
            }
            catch
            {
                cause = this.SetCauseOpt(cause, 5);
                return (Result.FileAccessError);
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }

            //カスタムマクロ変数ファイル読み込み
            if (FILES_MCRN.Load(fp_mcrn) == false)
            {
                // Step 6 marks a macro file that downloaded but could not be parsed.
                cause = this.SetCauseOpt(cause, 6);
                return (Result.FileAccessError);
            }
            return (Result.OK);
        }
        #endregion

        #region PMC アドレスデータ 読み込み／書き込み指令
        /// <summary>
        /// PMCのアドレスデータの読み込みを行います。
        /// </summary>
        /// <param name="adr_type">PMCアドレス型</param>
        /// <param name="s_number">アドレス番号(開始)</param>
        /// <param name="e_number">アドレス番号(終了)</param>
        /// <param name="iodbpmc">結果が格納される構造体</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result PmcRdpmcrng(IODBPMC.TYPEA adr_type, int s_number, int e_number, ref IODBPMC iodbpmc, ref int cause)
        {
            // Reads each address from s_number to e_number with one ReadPlcData call per address.
            // ret stays OK unless a transfer fails.
            Result ret = Result.OK;
            int rc = 0;
            cause = 0;  // 結果詳細クリア

            IODBPMC.TYPED type_d;
            // Range checks depend on the address type, and type_d comes back as BIT or INT.
            if (PmcRdpmcrngCheckNum(adr_type, s_number, e_number, out type_d) == false)
            {
                return (Result.NumberError);
            }

            // The range and types are stored before the count check, so a reversed range still
            // updates these fields before NumberError is returned.
            iodbpmc.datano_s = s_number;
            iodbpmc.datano_e = e_number;
            iodbpmc.type_a = adr_type;
            iodbpmc.type_d = type_d;

            // For example, s_number 10 and e_number 12 give 3 addresses; a reversed 12 to 10 gives
            // -1 and is rejected.
            int data_count = e_number - s_number + 1;
            if (data_count < 1)
            {
                return (Result.NumberError);
            }

            iodbpmc.data_count = data_count;
            // Replaces any existing array, so elements after a failed read stay 0.
            iodbpmc.data = new int[data_count];

            int pos = 0;
            for (int number = s_number; number <= e_number; number++)
            {
                // For example, type X and address 10 give "X   00A ".
                string Signal = PmcRdpmcrngCnvSignalStr(adr_type, number);
                MemoryStream TargetStream = new MemoryStream();
                try
                {
                    // On a transfer failure the loop stops. cause becomes the response code with
                    // no step digit, and the failing Result is returned.
                    ret = this.ReadPlcData(Signal, TargetStream, ref rc);
                    if (ret != Result.OK)
                    {
                        cause = this.SetCauseRc(cause, rc);
                        break;
                    }

                    // The response text is decoded as ASCII before parsing.
                    string sData = System.Text.Encoding.ASCII.GetString(TargetStream.ToArray()); //PMCのライブラリ側がASCII想定だからASCIIで返す。
                    try
                    {
                        // pos is incremented before int.Parse runs, so on a parse failure it
                        // already holds the index plus one. For example, a bad first reply gives
                        // cause 100.
                        iodbpmc.data[pos++] = int.Parse(sData);
                    }
                    catch
                    {
                        cause = this.SetCauseOpt(cause, pos);
                        return (Result.DataError);
                    }
                }
                finally
                {
                    try
                    {
                        // Each address gets its own MemoryStream, closed here before the next
                        // iteration.
                        TargetStream.Close();
                    }
                    catch
                    {
                    }
                }
            }
            return (ret);
        }
        /// <summary>
        /// PMCのアドレスデータ設定を行います。
        /// </summary>
        /// <param name="iodbpmc">データの設定された構造体</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result PmcWrpmcrng(IODBPMC iodbpmc , ref int cause)
        {
            // Writes each element of data to its address in order, one WritePlcData call per
            // address. Addresses written before a failure keep their new values.
            Result ret = Result.OK;
            int rc = 0;
            cause = 0;  // 結果詳細クリア

            IODBPMC.TYPED type_d;
            // type_d is recomputed from type_a, so the type_d field stored in the struct is
            // ignored.
            if (PmcRdpmcrngCheckNum(iodbpmc.type_a , iodbpmc.datano_s, iodbpmc.datano_e , out type_d) == false)
            {
                return (Result.NumberError);
            }

            int data_count = iodbpmc.datano_e - iodbpmc.datano_s + 1;
            if (data_count < 1)
            {
                return (Result.NumberError);
            }

            // data must be non-null and hold exactly one value per address; for example, range 0
            // to 7 needs 8 elements.
            if (iodbpmc.data.Length != data_count)
            {
                return (Result.NumberError);
            }

            int pos = 0;
            for (int number = iodbpmc.datano_s; number <= iodbpmc.datano_e; number++)
            {
                string Signal = PmcRdpmcrngCnvSignalStr(iodbpmc.type_a, number);

                string Data = string.Empty;
                switch (type_d)
                {
                    case IODBPMC.TYPED.BIT:
                        // Bit addresses accept only 0 or 1. For example, a 2 at index 3 returns
                        // DataError with cause 300, and a bad value at index 0 leaves cause 0.
                        if (iodbpmc.data[pos] == 0 || iodbpmc.data[pos] == 1) //0か1以外をセットしていたら異常ですよ
                        {
                            Data = iodbpmc.data[pos].ToString("0");
                        }
                        else
                        {
                            cause = this.SetCauseOpt(cause, pos);
                            return (Result.DataError);
                        }
                        break;
                    case IODBPMC.TYPED.INT:
                    default:
                        // Integer addresses are sent as plain decimal text; for example, -5
                        // becomes "-5".
                        Data = iodbpmc.data[pos].ToString();
                        break;
                }

                MemoryStream TargetStream = null;
                try
                {
                    TargetStream = new MemoryStream(Encoding.ASCII.GetBytes(Data));
                    ret = this.WritePlcData(Signal, TargetStream, ref rc);
                    if (ret != Result.OK)
                    {
                        // The index goes in the hundreds and the response code is added; for
                        // example, index 2 with rc 7 gives 207.
                        cause = this.SetCauseOpt(cause, pos);
                        cause = this.SetCauseRc(cause, rc);
                        break;
                    }
                }
                finally
                {
                    try
                    {
                        if (TargetStream != null)
                        {
                            TargetStream.Close();
                        }
                    }
                    catch
                    {
                    }
                }
                // pos advances only after a successful write, keeping it aligned with the address
                // being processed.
                pos++;
            }

            return (ret);
        }

        /// <summary>
        /// CNC日時を取得する。
        /// </summary>
        /// <param name="NcDateTime">CNC日時</param>
        /// <param name="cause">結果の詳細(失敗の場合)</param>
        /// <returns>結果</returns>
        public Result CncGettimer(ref DateTime NcDateTime, ref int cause)
        {
            // Thin wrapper over ReadDate: the stage check, the 14-byte parse and the result codes
            // all come from there, and cause is set to the ReadDate response code.
            Result ret;
            int rc = 0;

            cause = 0;  // 結果詳細クリア

            ret = this.ReadDate(ref NcDateTime, ref rc);
            cause = this.SetCauseRc(cause, rc);

            return (ret);
        }

        //指定アドレス全要素に対する、チェック。ここでOKでも、個別のビットとしてみたらNG、という場合は存在する。
        private bool PmcRdpmcrngCheckNum(IODBPMC.TYPEA adr_type, int s_number, int e_number, out IODBPMC.TYPED data_type )
        {
            // Every TYPEA member appears in one of the cases. A value cast from an undefined
            // integer matches none of them and returns true with INT.
            data_type = IODBPMC.TYPED.INT;

            switch (adr_type)
            {
                case IODBPMC.TYPEA.X:
                case IODBPMC.TYPEA.Y:
                case IODBPMC.TYPEA.BX:
                case IODBPMC.TYPEA.BY:
                    data_type = IODBPMC.TYPED.BIT;
                    // Bit-type I/O addresses accept 0 to 1023.
                    if (s_number < 0 || s_number > 1023 || e_number < 0 || e_number > 1023)
                    {
                        return (false);
                    }
                    break;
                case IODBPMC.TYPEA.BDX:
                case IODBPMC.TYPEA.BDY:
                case IODBPMC.TYPEA.LTV0:
                case IODBPMC.TYPEA.LTV1:
                case IODBPMC.TYPEA.LTV2:
                case IODBPMC.TYPEA.LTV3:
                case IODBPMC.TYPEA.LTP0:
                case IODBPMC.TYPEA.LTP1:
                case IODBPMC.TYPEA.LTP2:
                case IODBPMC.TYPEA.LTP3:
                case IODBPMC.TYPEA.LCV0:
                case IODBPMC.TYPEA.LCV1:
                case IODBPMC.TYPEA.LCV2:
                case IODBPMC.TYPEA.LCV3:
                case IODBPMC.TYPEA.LCP0:
                case IODBPMC.TYPEA.LCP1:
                case IODBPMC.TYPEA.LCP2:
                case IODBPMC.TYPEA.LCP3:
                    data_type = IODBPMC.TYPED.INT;
                    // Extended byte and ladder timer or counter addresses accept 0 to 255.
                    if (s_number < 0 || s_number > 255 || e_number < 0 || e_number > 255)
                    {
                        return (false);
                    }
                    break;
                case IODBPMC.TYPEA.M:
                    data_type = IODBPMC.TYPED.INT;
                    // Internal relays accept 0 to 8191.
                    if (s_number < 0 || s_number > 8191 || e_number < 0 || e_number > 8191)
                    {
                        return (false);
                    }
                    break;
                case IODBPMC.TYPEA.D:
                case IODBPMC.TYPEA.LD0:
                case IODBPMC.TYPEA.LD1:
                case IODBPMC.TYPEA.LD2:
                case IODBPMC.TYPEA.LD3:
                    data_type = IODBPMC.TYPED.INT;
                    // Data and ladder data addresses accept 0 to 2047.
                    if (s_number < 0 || s_number > 2047 || e_number < 0 || e_number > 2047)
                    {
                        return (false);
                    }
                    break;
                case IODBPMC.TYPEA.LM0:
                case IODBPMC.TYPEA.LM1:
                case IODBPMC.TYPEA.LM2:
                case IODBPMC.TYPEA.LM3:
                    data_type = IODBPMC.TYPED.BIT;
                    // Ladder relays are bit-typed and accept 0 to 1023.
                    if (s_number < 0 || s_number > 1023 || e_number < 0 || e_number > 1023)
                    {
                        return (false);
                    }
                    break;
            }
            // The order of start and end is not checked here; the callers reject a reversed range
            // through their count check.
            return (true);
        }

        private string PmcRdpmcrngCnvSignalStr(IODBPMC.TYPEA adr_type, int number)
        {
            string ret;
            string tmp;

            // The type name is padded to four characters; for example, "X" becomes "X   " and
            // "LTV0" stays as it is.
            ret = adr_type.ToString().PadRight(4);

            switch (adr_type)
            {
                case IODBPMC.TYPEA.X:
                case IODBPMC.TYPEA.Y:
                case IODBPMC.TYPEA.BX:
                case IODBPMC.TYPEA.BY:
                    // Three hex digits plus a trailing space; for example, 10 becomes "00A " and
                    // 1023 becomes "3FF ".
                    tmp = number.ToString("X3").PadRight(4);
                    break;
                case IODBPMC.TYPEA.BDX:
                case IODBPMC.TYPEA.BDY:
                case IODBPMC.TYPEA.LTV0:
                case IODBPMC.TYPEA.LTV1:
                case IODBPMC.TYPEA.LTV2:
                case IODBPMC.TYPEA.LTV3:
                case IODBPMC.TYPEA.LTP0:
                case IODBPMC.TYPEA.LTP1:
                case IODBPMC.TYPEA.LTP2:
                case IODBPMC.TYPEA.LTP3:
                case IODBPMC.TYPEA.LCV0:
                case IODBPMC.TYPEA.LCV1:
                case IODBPMC.TYPEA.LCV2:
                case IODBPMC.TYPEA.LCV3:
                case IODBPMC.TYPEA.LCP0:
                case IODBPMC.TYPEA.LCP1:
                case IODBPMC.TYPEA.LCP2:
                case IODBPMC.TYPEA.LCP3:
                    // Three decimal digits plus a trailing space; for example, BDX 7 becomes "BDX
                    // 007 ".
                    tmp = number.ToString("D3").PadRight(4);
                    break;
                default:
                    // M, D, LD and LM addresses use four decimal digits; for example, D 9999
                    // becomes "D   9999" and LM0 5 becomes "LM0 0005".
                    tmp = number.ToString("D4");
                    break;
            }

            return (ret + tmp);
        }
        #endregion

        #region Cause情報の書式
        //Cause情報の編集ユーティリティルーチン
        private int SetCauseOpt(int cause, int opt)
        {   //Cause情報の下二桁を残し、上位をオプションの情報に置き換える
            // For example, cause 1234 with opt 5 keeps 34 and adds 500, giving 534; with cause 0
            // the result is simply opt * 100.
            int n = cause % 100;
            return (n + (opt * 100));
        }
        private int SetCauseRc(int cause, int rc)
        {   //Cause情報に返却コードを加算する
            // Plain addition onto the step value; for example, 100 + 12 gives 112.
            return (cause + rc);
        }
        #endregion
        #endregion
    }
}
