namespace Rendatix.MtConnect.Common
{
	/// <summary>
	/// 実行モード
	/// </summary>
	public enum eCMN_Mode
	{
		/// <summary>
		/// MANUAL
		/// </summary>
		MANUAL,
		/// <summary>
		/// MANUAL DATA INPUT
		/// </summary>
		MANUAL_DATA_INPUT,
		/// <summary>
		/// AUTOMATIC
		/// </summary>
		AUTOMATIC,
		/// <summary>
		/// EDIT
		/// </summary>
		EDIT
	}

	/// <summary>
	/// 実行状態
	/// </summary>
	public enum eCMN_ExecutionKind
	{
		/// <summary>
		/// 実行状態未設定
		/// </summary>
		NONE = 0,
		/// <summary>
		/// 準備未完了
		/// </summary>
		READY,
		/// <summary>
		/// 機械動作状態
		/// </summary>
		ACTIVE,
		/// <summary>
		/// プログラム停止
		/// </summary>
		INTERRUPTED, 
		/// <summary>
		/// 送り停止
		/// </summary>
		FEED_HOLD,
		/// <summary>
		/// 停止状態
		/// </summary>
		STOPPED,
		/// <summary>
		/// オプショナル停止
		/// </summary>
		OPTIONAL_STOP, 
		/// <summary>
		/// プログラム停止Ｍ００、
		/// プログラム停止リセット状態
		/// </summary>
		PROGRAM_STOPPED,
		/// <summary>
		/// プログラム停止M30
		/// </summary>
		PROGRAM_COMPLETED,
	}

	/// <summary>
	/// エラー対応
	/// </summary>
	public enum eCMN_ErrorOptMode
	{
		/// <summary>
		/// オプション無し
		/// </summary>
		NoOption,
		/// <summary>
		/// pre オプション
		/// </summary>
		PreOption,
		/// <summary>
		/// post オプション
		/// </summary>
		PostOption,
		/// <summary>
		/// NetやAlarmで改行ありで呼び出す
		/// </summary>
		MultiLineMsg,
		/// <summary>
		/// 改行ありで呼び出す　promptが複数ある場合
		/// </summary>
		PostOptionWithMultiLine,
	}


	/// <summary>
	/// エラー対応
	/// </summary>
	public enum eCMN_ErrorID
	{
		/// <summary>
		/// なし
		/// </summary>
		None,
		/// <summary>
		/// ファイルアクセス不可
		/// </summary>
		FileAccessError,
		/// <summary>
		/// Configuration.dll.config ファイルなし
		/// </summary>
		ConfigurationFileNotFound,
		/// <summary>
		/// AlarmDef.XML ファイルなし
		/// </summary>
		AlarmDefFileNotFound,
		/// <summary>
		/// Settings.XML ファイルなし
		/// </summary>
		SettingFileNotFound,
		/// <summary>
		/// 削除しますか
		/// </summary>
		ConfirmDelete,
		/// <summary>
		/// すでに登録されています
		/// </summary>
		ConfirmAlreadyExist,
		/// <summary>
		/// 入力内容に誤りがあります
		/// </summary>
		InputDataError,
		/// <summary>
		/// 作業ファイルが存在しない
		/// </summary>
		WorkingFolderNotExit,
		/// <summary>
		/// フォルダ作成エラー
		/// </summary>
		FolderCreateError,
		/// <summary>
		/// すでに稼働中です
		/// </summary>
		RunningNow,
		/// <summary>
		/// 多重起動
		/// </summary>
		MultiExecError,
	}

	/// <summary>
	/// エラー応答
	/// </summary>
	public enum eCMN_ErrorResponse
	{
		/// <summary>
		/// 未定義
		/// </summary>
		None,
		/// <summary>
		/// OK
		/// </summary>
		OK,
		/// <summary>
		/// キャンセル
		/// </summary>
		Cancel,
		/// <summary>
		/// 終了
		/// </summary>
		Quit,
		/// <summary>
		/// 致命的なエラー
		/// </summary>
		Fatal,
		/// <summary>
		/// リトライ　テスト計測
		/// </summary>
		Retry,
		/// <summary>
		/// 保存
		/// </summary>
		Save,
		/// <summary>
		/// 続行
		/// </summary>
		Continue,
		/// <summary>
		/// リトライ 計測
		/// </summary>
		RetryMeasure,
		/// <summary>
		/// 設定呼び出し
		/// </summary>
		OpenSetting,
		/// <summary>
		/// スキップ
		/// </summary>
		Skip,
	}


	/// <summary>
	/// 実行状態
	/// </summary>
	public enum eCMN_ExecStatus
	{
		/// <summary>
		/// NONE
		/// </summary>
		None,
		/// <summary>
		/// Waiting
		/// </summary>
		Waiting,
		/// <summary>
		/// Running
		/// </summary>
		Running,
		/// <summary>
		/// Error
		/// </summary>
		Error,
	}


	/// <summary>
	/// Mt-connectシーケンスモード
	/// </summary>
	public enum eCMN_AgentMode
	{
		/// <summary>
		/// NC別動作
		/// </summary>
		TYPE1,

		/// <summary>
		/// NC共通動作
		/// </summary>
		TYPE2,
	}

	/// <summary>
	/// CNCシリーズ
	/// </summary>
	public enum eCMN_CncSeries
	{
		/// <summary>
		/// 0i-F
		/// </summary>
		C00,
	}

	/// <summary>
	/// 動作モード
	/// </summary>
	public enum eCMN_RunMode
	{
		/// <summary>
		/// 通常
		/// </summary>
		Normal,
		/// <summary>
		/// デバック
		/// </summary>
		Debug,
	}

	/// <summary>
	/// 言語
	/// </summary>
	public enum eCMN_Language
	{
		/// <summary>
		/// 日本語
		/// </summary>
		Japanese = 0,
		/// <summary>
		/// 英語
		/// </summary>
		English = 1,
		/// <summary>
		/// OSの設定に従う
		/// </summary>
		Auto = 9999,
	}

	/// <summary>
	/// NC / 変換
	/// </summary>
	public enum eCMN_NcConv
	{
		/// <summary>
		/// NC
		/// </summary>
		NC,
		/// <summary>
		/// 変換
		/// </summary>
		CONV,
	}

	/// <summary>
	/// 単位系
	/// </summary>
	public enum eCMN_Unit
	{
		/// <summary>
		/// メートル
		/// </summary>
		METRIC,
		/// <summary>
		/// インチ
		/// </summary>
		INCH,
	}
}
