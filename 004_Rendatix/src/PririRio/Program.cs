using System;
using System.Windows.Forms;

namespace PririRio
{
	/// <summary>
	/// アプリケーションのメイン エントリ ポイントを含むクラスです。
	/// </summary>
	static class Program
	{
		/// <summary>
		/// アプリケーションのメイン エントリ ポイントです。
		/// </summary>
		[STAThread]
		static void Main()
		{
			// Must run before any window is created.
			System.Windows.Forms.Application.EnableVisualStyles();
			System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);
			// The message loop ends when the start form closes, which happens after the main form
			// is dismissed.
			System.Windows.Forms.Application.Run(new cFormStart());
		}
	}
}
