namespace Rendatix.MtConnect.FormSettings
{
	/// <summary>
	/// FormSettings編集モード
	/// </summary>
	public enum eEditMode
	{
		/// <summary>
		/// None is the state when no edit is in progress.
		/// </summary>
		None,
		Edit,
		Add,
		AddCopy,
		Delete,
		Move

	}

	/// <summary>
	/// FormSettings editor戻り値
	/// </summary>
	public enum eEditResult
	{
		/// <summary>
		/// Quit reports that the editor closed without completing.
		/// </summary>
		None,
		Complete,
		Quit,
	}
}
