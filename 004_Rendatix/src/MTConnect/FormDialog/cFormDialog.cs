/*
 * Shows an operator guidance window built from a cDescriptor and records which button the operator
 * pressed. cDescriptor copies up to 11 text lines and up to MAX_BUTTON_NUM button texts into fixed
 * arrays and limits the default button index. The constructor loads the symbol image, fills the
 * text through SetLines, sizes the text box and form from Lbl_Dummy, and then lays out the buttons
 * through SetButtons; the Shown event later calls SetFocus. With N buttons the texts sit on the
 * last N of A, B, C and D. Each click handler maps its button back to a text index in Result,
 * which stays -1 when no mapping applies.
 */
using System;
using System.Windows.Forms;
using Rendatix.MtConnect.Common;

namespace Rendatix.MtConnect.FormDialog
{
    /// <summary>
    ///     操作者案内表示ウィンドウクラス
    /// </summary>
    public partial class cFormDialog : Form
    {
        /// <summary>
        ///     ウィンドウの表示に必要な情報を保持するクラス
        /// </summary>
        public class cDescriptor
        {
            /// <summary>
            ///     スマイル種別
            /// </summary>
            public cCMN_Dialog.eSymbol Symbol;
            /// <summary>
            ///     表題
            /// </summary>
            public string Title;
            /// <summary>
            ///     シンボル画像ファイル名
            /// </summary>
            public string PictFile;
            /// <summary>
            ///     テキスト内容
            /// </summary>
            public string[]     Lines       = new string[11];
            /// <summary>
            ///     テキスト行数
            /// </summary>
            public int          LineCount;
            /// <summary>
            ///     ボタン数
            /// </summary>
            public int          BtnCount;
            /// <summary>
            ///     ボタンテキスト
            /// </summary>
            public string[]     BtnText     = new string[MAX_BUTTON_NUM];
            /// <summary>
            ///     デフォルトボタン番号
            /// </summary>
            public int          DefaultBtn;
            /// <summary>
            ///     テキスト文字列の関する色情報
            /// </summary>
            public cCMN_Dialog.stColorDef   ColDef;

            /// <summary>
            /// 操作者案内表示ウィンドウの描画パラメータ
            /// </summary>
            /// <remarks>
            /// 各パラメータに入力された値から未入力の項目を補完する設定をします。
            /// </remarks>
            public cDescriptor(
                        cCMN_Dialog.eSymbol	    Symbol,
                        string                  title,
                        string                  PictFile,
                        string[]                lines,
                        string[]                buttons,
                        int                     default_button,
                        cCMN_Dialog.stColorDef  coldef)
            {
                this.Symbol    = Symbol;
                Title       = title;
                this.PictFile  = PictFile;

                try
                {
                    int i;
                    // Every slot starts empty, so unused lines and buttons read as string.Empty,
                    // which SetButtons tests to decide whether to hide a button.
                    for (i = 0; i < Lines.Length; i++)  Lines[i] = string.Empty;
                    for (i = 0; i < BtnText.Length; i++) BtnText[i] = string.Empty;

                    i = 0;
                    // Lines are copied in order and LineCount is the number copied. More than 11
                    // lines, or a null array, throws here, and the empty catch then skips every
                    // later step, leaving LineCount, BtnCount, DefaultBtn and ColDef at their
                    // defaults.
                    foreach (string s in lines) Lines[i++] = s;
                    LineCount = i;

                    i = 0;
                    // More than 4 button texts throws the same way and leaves BtnCount at 0, so
                    // SetButtons shows no button.
                    foreach (string s in buttons) BtnText[i++] = s;
                    BtnCount = i;

                    // DefaultBtn is limited only from above. With 2 buttons and default_button 5
                    // it becomes 1, and with no buttons it becomes -1. A negative input passes
                    // through unchanged, and SetFocus handles out-of-range values in its default
                    // branches.
                    if (default_button > BtnCount - 1) DefaultBtn = BtnCount - 1;
                    else DefaultBtn = default_button;
                    ColDef = coldef;
                }
                catch
                {
                    // 特に処理なし
                }
            }
        }
        /// <summary>
        /// ボタン数
        /// </summary>
        public const int MAX_BUTTON_NUM = 4;

        /// <summary>
        /// 操作者案内表示ウィンドウの描画パラメータ
        /// </summary>
        private cDescriptor Descriptor;

        /// <summary>
        ///     操作者案内表示画面の表示結果(操作者が選択したボタンの番号)を格納する
        /// </summary>
        public int Result;

        /// <summary>
        ///     操作者案内表示ウィンドウの初期化
        /// </summary>
        public cFormDialog(cDescriptor desc)
        {
            Descriptor = desc;
            // Result starts at -1, so a close that no click handler maps to a button cannot be
            // mistaken for index 0.
            Result = -1;

            // 一般
            InitializeComponent();
            Text = Descriptor.Title;

            // シンボル画像初期化
            PictBox_Symbol.Image = null;
            // Image.FromFile throws if PictFile is missing or is not an image, and nothing here
            // catches it, so the constructor fails and the exception reaches the caller.
            PictBox_Symbol.Image = System.Drawing.Image.FromFile(desc.PictFile);

            // テキストボックスの初期化
            RTBox_Msg.LanguageOption = RichTextBoxLanguageOptions.UIFonts;

            // SetLines must run before the sizing below, because it places RTBox_Msg and gives
            // Lbl_Dummy the same text and font, and the next lines use Lbl_Dummy's size.
            SetLines();

            // The designer width is kept so the form can only widen here, never shrink.
            int wd = Width;

            // 幅の設定(仮)
            RTBox_Msg.Width = Lbl_Dummy.Width + 10;
            // The required width is the text's right edge plus a 20-pixel margin; e.g. Left 90 and
            // Lbl_Dummy.Width 300 give an RTBox width of 310 and x = 420, so a 400-wide form grows
            // to 420.
            int x = RTBox_Msg.Left + RTBox_Msg.Width + 20;
            if (wd < x) Width = x;

            // The height is the label height plus 10 in the same way; SetButtons, called next,
            // reads this height to size the form.
            RTBox_Msg.Height = Lbl_Dummy.Height + 10;

            // ボタンの処理
            SetButtons();

            BringToFront();
        }
        /// <summary>
        /// 操作者案内表示ウィンドウ表示完了後のフォーカス配置
        /// </summary>
        private void cFormDialog_Shown(object sender, EventArgs e)
        {
            // Focus is placed once the window is on screen; the Btn_D.Focus call inside SetButtons
            // runs earlier, during construction.
            SetFocus();
        }

        /// <summary>
        /// テキスト描画
        /// </summary>
        /// <remarks>
        /// レイアウトを調整します。
        /// </remarks>
        private void SetLines()
        {
            // 位置合わせの際にRichTextにしたほうがポイントサイズを容易に調整できるだろう、という判断
            RTBox_Msg.Left = PictBox_Symbol.Location.X + PictBox_Symbol.Width + 10;
            // Both controls start 10 pixels right of the symbol picture, so the measuring label
            // and the visible text share one left edge.
            Lbl_Dummy.Left = PictBox_Symbol.Location.X + PictBox_Symbol.Width + 10;

            // スマイルレベルを「良好／不良」の場合は文字サイズを大きくする。日報の画面サイズと案内メッセージ文章量による調整
            switch (Descriptor.Symbol)
            {
                // For OK and NG, both controls switch to 18 points in the same font family, which
                // keeps the label's size in step with the text box; other symbols keep the
                // designer font.
                case cCMN_Dialog.eSymbol.OK:
                case cCMN_Dialog.eSymbol.NG:
                    RTBox_Msg.Font = new System.Drawing.Font(RTBox_Msg.Font.FontFamily, 18);
                    Lbl_Dummy.Font = new System.Drawing.Font(RTBox_Msg.Font.FontFamily, 18);
                    break;
            }

            // テキスト内容の設定
            RTBox_Msg.Text = string.Empty;
            Lbl_Dummy.Text = string.Empty;

            // flg puts Environment.NewLine between lines, never before the first or after the
            // last; e.g. lines "a" and "b" give "a", NewLine, "b". Lbl_Dummy receives the
            // identical text.
            bool flg = false;
            for (int i = 0; i < Descriptor.LineCount; i++)
            {
                if (flg)
                {
                    RTBox_Msg.Text += Environment.NewLine;
                    Lbl_Dummy.Text += Environment.NewLine;
                }
                RTBox_Msg.Text += Descriptor.Lines[i];
                Lbl_Dummy.Text += Descriptor.Lines[i];
                flg = true;
            }

            // 特定文字の色調整
            if (Descriptor.ColDef.Enable)
            {
                // ColDef.Pos and Length are character offsets into the joined text, so the line
                // breaks before a line count toward Pos; only that span is recoloured.
                RTBox_Msg.Select(Descriptor.ColDef.Pos, Descriptor.ColDef.Length);
                RTBox_Msg.SelectionColor = Descriptor.ColDef.Color;
            }
        }
        /// <summary>
        /// ボタン描画
        /// </summary>
        /// <remarks>
        /// 　使用可能なボタンを描画
        /// 　文字列の指定のないボタンは隠す
        /// </remarks>
        private void SetButtons()
        {
            int wHeight;

            // The form height follows whichever bottom edge is lower, the text box or the picture,
            // plus 50 and the button panel height; e.g. text bottom 200, picture bottom 120 and
            // panel height 40 give 290.
            if (RTBox_Msg.Location.Y + RTBox_Msg.Height < PictBox_Symbol.Location.Y + PictBox_Symbol.Height)
            {
                wHeight = PictBox_Symbol.Location.Y + PictBox_Symbol.Height + 50 + FlowLayoutPanel1.Height;
            }
            else
            {
                wHeight = RTBox_Msg.Location.Y + RTBox_Msg.Height + 50 + FlowLayoutPanel1.Height;
            }
            Height = wHeight;

            // ボタンの表示
            Btn_A.Visible = false;
            Btn_B.Visible = false;
            Btn_C.Visible = false;
            Btn_D.Visible = false;

            // Buttons fill from the right. N texts go to the last N of A, B, C and D in order, so
            // BtnText[0] lands on A for 4 buttons, on B for 3, on C for 2 and on D for 1. A slot
            // with empty text stays hidden, and counts outside 1 to 4 show nothing.
            switch (Descriptor.BtnCount)
            {
                case 4:
                    if (Descriptor.BtnText[0] != string.Empty)
                    {
                        Btn_A.Text = Descriptor.BtnText[0];
                        Btn_A.Visible = true;
                    }
                    if (Descriptor.BtnText[1] != string.Empty)
                    {
                        Btn_B.Text = Descriptor.BtnText[1];
                        Btn_B.Visible = true;
                    }
                    if (Descriptor.BtnText[2] != string.Empty)
                    {
                        Btn_C.Text = Descriptor.BtnText[2];
                        Btn_C.Visible = true;
                    }
                    if (Descriptor.BtnText[3] != string.Empty)
                    {
                        Btn_D.Text = Descriptor.BtnText[3];
                        Btn_D.Visible = true;
                    }
                    break;
                case 3:
                    Btn_A.Visible = false;
                    if (Descriptor.BtnText[0] != string.Empty)
                    {
                        Btn_B.Text = Descriptor.BtnText[0];
                        Btn_B.Visible = true;
                    }
                    if (Descriptor.BtnText[1] != string.Empty)
                    {
                        Btn_C.Text = Descriptor.BtnText[1];
                        Btn_C.Visible = true;
                    }
                    if (Descriptor.BtnText[2] != string.Empty)
                    {
                        Btn_D.Text = Descriptor.BtnText[2];
                        Btn_D.Visible = true;
                    }
                    break;
                case 2:
                    Btn_A.Visible = false;
                    Btn_B.Visible = false;
                    if (Descriptor.BtnText[0] != string.Empty)
                    {
                        Btn_C.Text = Descriptor.BtnText[0];
                        Btn_C.Visible = true;
                    }
                    if (Descriptor.BtnText[1] != string.Empty)
                    {
                        Btn_D.Text = Descriptor.BtnText[1];
                        Btn_D.Visible = true;
                    }
                    break;
                case 1:
                    Btn_A.Visible = false;
                    Btn_B.Visible = false;
                    Btn_C.Visible = false;
                    if (Descriptor.BtnText[0] != string.Empty)
                    {
                        Btn_D.Text = Descriptor.BtnText[0];
                        Btn_D.Visible = true;
                    }

                    // With a single button, D gets focus right away; SetFocus repeats this once
                    // the form is shown.
                    Btn_D.Focus();
                    break;
                default:
                    Btn_A.Visible = false;
                    Btn_B.Visible = false;
                    Btn_C.Visible = false;
                    Btn_D.Visible = false;
                    break;
            }
        }
        /// <summary>
        /// フォーカス配置
        /// </summary>
        /// <remarks>
        /// フォーカスを指定ボタンに配置
        /// </remarks>
        private void SetFocus()
        {
            // DefaultBtn uses the same right-aligned offset, so the focused button is the one at
            // position (4 - BtnCount) + DefaultBtn counting from A; e.g. 3 buttons with DefaultBtn
            // 2 focus Btn_D. An out-of-range index falls back to the first button in use, and a
            // count of 0 moves no focus.
            switch (Descriptor.BtnCount)
            {
                case 4:
                    switch (Descriptor.DefaultBtn)
                    {
                        case 0: Btn_A.Focus(); break;
                        case 1: Btn_B.Focus(); break;
                        case 2: Btn_C.Focus(); break;
                        case 3: Btn_D.Focus(); break;
                        default: Btn_A.Focus(); break;
                    }
                    break;
                case 3:
                    switch (Descriptor.DefaultBtn)
                    {
                        case 0: Btn_B.Focus(); break;
                        case 1: Btn_C.Focus(); break;
                        case 2: Btn_D.Focus(); break;
                        default: Btn_B.Focus(); break;
                    }
                    break;
                case 2:
                    switch (Descriptor.DefaultBtn)
                    {
                        case 0: Btn_C.Focus(); break;
                        case 1: Btn_D.Focus(); break;
                        default: Btn_C.Focus(); break;
                    }
                    break;
                case 1:
                    Btn_D.Focus();
                    break;
                default:
                    break;
            }
        }
        /// <summary>
        /// 操作者案内表示画面「Ａ」ボタン
        /// </summary>
        /// <remarks>
        /// 「ＯＫ」ボタンは隠す。ボタン文字列をずらして表示。Endless。
        /// </remarks>
        private void Btn_A_Click(object sender, EventArgs e)
        {
            // A carries a text only when there are four buttons, so only that case sets Result
            // (0). The other branches re-apply the right-aligned texts and visibility without the
            // empty-text check, and Result keeps its value.
            switch (Descriptor.BtnCount)
            {
                case 4:
                    Result = 0;
                    break;
                case 3:
                    Btn_A.Visible = false;
                    Btn_B.Text = Descriptor.BtnText[0];
                    Btn_B.Visible = true;
                    Btn_C.Text = Descriptor.BtnText[1];
                    Btn_C.Visible = true;
                    Btn_D.Text = Descriptor.BtnText[2];
                    Btn_D.Visible = true;
                    break;
                case 2:
                    Btn_A.Visible = false;
                    Btn_B.Visible = false;
                    Btn_C.Text = Descriptor.BtnText[0];
                    Btn_C.Visible = true;
                    Btn_D.Text = Descriptor.BtnText[1];
                    Btn_D.Visible = true;
                    break;
                case 1:
                    Btn_A.Visible = false;
                    Btn_B.Visible = false;
                    Btn_C.Visible = false;
                    Btn_D.Text = Descriptor.BtnText[0];
                    Btn_D.Visible = true;
                    break;
                default:
                    Btn_A.Visible = false;
                    Btn_B.Visible = false;
                    Btn_C.Visible = false;
                    Btn_D.Visible = false;
                    break;
            }

            // Close ends the dialog after every branch; after that, Result is the only record of
            // the choice.
            Close();
        }
        /// <summary>
        /// 操作者案内表示画面「Ｂ」ボタン
        /// </summary>
        /// <remarks>
        /// 操作者案内表示画面「B」ボタンコントロール。ボタン文字列をずらして表示。Endless。
        /// </remarks>
        private void Btn_B_Click(object sender, EventArgs e)
        {
            // B holds text index 1 with four buttons and index 0 with three; other counts leave
            // Result unchanged.
            switch (Descriptor.BtnCount)
            {
                case 4:
                    Result = 1;
                    break;
                case 3:
                    Result = 0;
                    break;
                default:
                    break;
            }

            Close();
        }
        /// <summary>
        /// 操作者案内表示画面「Ｃ」ボタン
        /// </summary>
        /// <remarks>
        /// 操作者案内表示画面「C」ボタンコントロール。ボタン文字列をずらして表示。Endless。
        /// </remarks>
        private void Btn_C_Click(object sender, EventArgs e)
        {
            // C maps to index 2, 1 or 0 for four, three or two buttons; the switch has no default,
            // so any other count keeps Result.
            switch (Descriptor.BtnCount)
            {
                case 4:
                    Result = 2;
                    break;
                case 3:
                    Result = 1;
                    break;
                case 2:
                    Result = 0;
                    break;
            }

            Close();
        }
        /// <summary>
        /// 操作者案内表示画面「Ｄ」ボタン
        /// </summary>
        /// <remarks>
        /// 操作者案内表示画面「D」ボタンコントロール。ボタン文字列をずらして表示。Endless。
        /// </remarks>
        private void Btn_D_Click(object sender, EventArgs e)
        {
            // D always carries the last text, so Result = BtnCount - 1; e.g. 3 for four buttons
            // and 0 for one.
            switch (Descriptor.BtnCount)
            {
                case 4:
                    Result = 3;
                    break;
                case 3:
                    Result = 2;
                    break;
                case 2:
                    Result = 1;
                    break;
                case 1:
                    Result = 0;
                    break;
                default:
                    break;
            }

            Close();
        }
    }
}
