/*
 * Keeps the shared object it is given and, once the form is first shown, writes its AppTitle and
 * AppVers into the title label.
 */
using System;
using System.Windows.Forms;
using Rendatix.MtConnect.Common;

namespace Rendatix.MtConnect.FormInfo
{
    /// <summary>
    ///     認証画面クラス
    /// </summary>
    public partial class cFormInfo : Form
    {
        /// <summary>
        /// 共通オブジェクト
        /// </summary>
        cCMN_CmnObjs CmnObjs;

        /// <summary>
        /// 認証画面の初期化
        /// </summary>
        public cFormInfo(cCMN_CmnObjs CmnObjs)
        {
            this.CmnObjs = CmnObjs;

            InitializeComponent();
        }
        /// <summary>
        /// 認証画面表示直後にアプリケーション名称表示
        /// </summary>
        private void cFormInfo_Shown(object sender, EventArgs e)
        {
            // This runs in Shown, after InitializeComponent has applied its resource text; e.g.
            // title "X" and version "1.0" give "X (1.0)".
            Lbl_Title_Vers.Text = CmnObjs.AppTitle + " (" + CmnObjs.AppVers + ")";
        }
        
    }
}
