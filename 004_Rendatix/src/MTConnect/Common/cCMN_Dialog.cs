/*
 * Keeps a fixed table of alarm and confirmation dialogs keyed by error ID and uses it to show
 * modal dialogs or to build text for messages and logs. Each entry holds a display number, a
 * symbol, per-language texts, button texts and the response each button maps to. The constructor
 * loads the table into a hashtable, and the lookup methods read from it. The Confirm methods look
 * up an entry, pick texts by the current language index, add caller text in one of several
 * layouts, show a cFormDialog and turn the clicked button index back into a response;
 * ConfirmDialog(ref err) chooses the layout from the error's option mode. Dialog2StringSub builds
 * the same content as a slash-separated string, and the Get methods give simpler joins.
 */
namespace Rendatix.MtConnect.Common
{
    using Rendatix.MtConnect.FormDialog;
    using System.Collections;
    using System.Drawing;
    using System.IO;

    public partial class cCMN_Dialog
    {
        /// <summary>
        /// Maps each eCMN_ErrorID to its boxed stDialogDefine; a lookup of an ID not in the table
        /// returns null, and the unboxing cast in the callers then throws.
        /// </summary>
        private System.Collections.Hashtable ErrorInfo;
        private stDialogDefine[] DialogDefineTable;
        /// <summary>
        /// Supplies the current language index, the shared dialog caption string and the symbol
        /// picture folder.
        /// </summary>
        private cCMN_CmnObjs CmnObjs;

        /// <summary>
        /// Builds the fixed table and indexes it by ID; the lookup methods depend on ErrorInfo
        /// being filled here.
        /// </summary>
        public cCMN_Dialog(cCMN_CmnObjs CmnObjs)
        {
            // Each entry lists its texts with index 0 in Japanese and index 1 in English, matching
            // the language index used by the lookups; None has a single empty text. Numbers are
            // written in hex, e.g. 0x3e8 is 1000 and 0x2328 is 9000. Each entry's button texts
            // pair one-to-one with its BtnResult array, so button 0 of ConfirmDelete maps to OK
            // and button 1 to Cancel. ConfirmDelete and ConfirmAlreadyExist lines begin with a
            // space so a prefixed name reads apart from them.
            stDialogDefine[] defineTable = new stDialogDefine[] { new stDialogDefine(eCMN_ErrorID.None, 0, eSymbol.Error, new stDialogText[] { new stDialogText("", new string[] { "" }, new string[] { "" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.Cancel }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.FileAccessError, 0x3e8, eSymbol.Error, new stDialogText[] { new stDialogText("", new string[] { "ファイルアクセスエラー" }, new string[] { "中断" }), new stDialogText("", new string[] { "File access error." }, new string[] { "QUIT" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.Fatal }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.ConfigurationFileNotFound, 0x3ea, eSymbol.Warning, new stDialogText[] { new stDialogText("", new string[] { "コンフィグレーションファイルなし" }, new string[] { "OK" }), new stDialogText("", new string[] { "Configuration file not found." }, new string[] { "OK" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.OK }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.AlarmDefFileNotFound, 0x3eb, eSymbol.Warning, new stDialogText[] { new stDialogText("", new string[] { "アラーム定義ファイルなし" }, new string[] { "OK" }), new stDialogText("", new string[] { "Alarm definition file not found." }, new string[] { "OK" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.OK }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.SettingFileNotFound, 0x3ec, eSymbol.Warning, new stDialogText[] { new stDialogText("", new string[] { "設定ファイルなし" }, new string[] { "OK" }), new stDialogText("", new string[] { "Setting file not found." }, new string[] { "OK" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.OK }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.ConfirmDelete, 0x3ef, eSymbol.Warning, new stDialogText[] { new stDialogText("", new string[] { " を削除します。", "よろしいですか？" }, new string[] { "OK", "キャンセル" }), new stDialogText("", new string[] { " Delete.", "Is it OK ?" }, new string[] { "OK", "CANCEL" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.OK, eCMN_ErrorResponse.Cancel }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.ConfirmAlreadyExist, 0x3f0, eSymbol.Warning, new stDialogText[] { new stDialogText("", new string[] { " は既に登録されています。" }, new string[] { "OK" }), new stDialogText("", new string[] { " It is already registered." }, new string[] { "OK" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.OK }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.InputDataError, 0x3f3, eSymbol.Warning, new stDialogText[] { new stDialogText("", new string[] { "入力データエラー" }, new string[] { "OK" }), new stDialogText("", new string[] { "Input data error." }, new string[] { "OK" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.OK }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.WorkingFolderNotExit, 0x3f5, eSymbol.Warning, new stDialogText[] { new stDialogText("", new string[] { "作業用フォルダがありません" }, new string[] { "OK" }), new stDialogText("", new string[] { "Working folder not exist." }, new string[] { "OK" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.OK }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.FolderCreateError, 0x3f6, eSymbol.Error, new stDialogText[] { new stDialogText("", new string[] { "フォルダ作成エラー" }, new string[] { "中断" }), new stDialogText("", new string[] { "Folder creation error." }, new string[] { "QUIT" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.Fatal }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.RunningNow, 0x3f7, eSymbol.Information, new stDialogText[] { new stDialogText("", new string[] { "実行を停止して下さい" }, new string[] { "OK" }), new stDialogText("", new string[] { "Please stop running." }, new string[] { "OK" }) }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.OK }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }), new stDialogDefine(eCMN_ErrorID.MultiExecError, 0x2328, eSymbol.Error, new stDialogText[] { 
                    new stDialogText("", new string[] { "既に起動されています。多重起動はできません。", "It has already been started.Multiple startup is not possible." }, new string[] { "中断" }), new stDialogText("", new string[] { "It has already been started.Multiple startup is not possible." }, new string[] { "QUIT" })
                 }, new eCMN_ErrorResponse[] { eCMN_ErrorResponse.Quit }, 0, new stColorDef[] { new stColorDef(false, 0, 0, Color.Black), new stColorDef(false, 0, 0, Color.Black) }) };
            this.ErrorInfo = new Hashtable();
            this.DialogDefineTable = defineTable;
            this.CmnObjs = CmnObjs;
            this.ErrorInfo.Clear();
            foreach (stDialogDefine define in this.DialogDefineTable)
            {
                // Hashtable.Add throws ArgumentException on a repeated key, so each ID may appear
                // only once in the table or construction fails.
                this.ErrorInfo.Add(define.Id, define);
            }
        }

        /// <summary>
        /// Dispatches on err.OptMode, stores the response in err.Responce and returns it; for a
        /// mode not listed, no dialog is shown and the existing Responce is returned unchanged.
        /// </summary>
        public eCMN_ErrorResponse ConfirmDialog(ref cCMN_Error err)
        {
            eCMN_ErrorOptMode optMode = err.OptMode;
            if (optMode == eCMN_ErrorOptMode.NoOption)
            {
                err.Responce = this.ConfirmDialog(err.ID);
            }
            else if (optMode == eCMN_ErrorOptMode.PostOption)
            {
                err.Responce = this.ConfirmDialogPostOption(err.ID, err.OptStr);
            }
            else if (optMode == eCMN_ErrorOptMode.PreOption)
            {
                err.Responce = this.ConfirmDialogPreOption(err.ID, err.OptStr);
            }
            else if (optMode == eCMN_ErrorOptMode.MultiLineMsg)
            {
                err.Responce = this.ConfirmDialogMultiLineMsg(err.ID, err.MultiLineMsg);
            }
            else if (optMode == eCMN_ErrorOptMode.PostOptionWithMultiLine)
            {
                err.Responce = this.PostOptionWithMultiLine(err.ID, err.OptStr, err.MultiLineMsg);
            }
            return err.Responce;
        }

        /// <summary>
        /// Shows the entry's own lines with no caller text. Any failure, including an unknown ID, a
        /// language index past the entry's texts or an error while showing the dialog, is swallowed
        /// and returns None.
        /// </summary>
        public eCMN_ErrorResponse ConfirmDialog(eCMN_ErrorID id)
        {
            eCMN_ErrorResponse response = eCMN_ErrorResponse.None;
            try
            {
                // Language is used directly as an index into Text, so every table entry must list
                // its texts in the same language order; None has only one text entry, so
                // any language other than index 0 throws here and yields None.
                int lang = (int) this.CmnObjs.Language;
                stDialogDefine define = (stDialogDefine) this.ErrorInfo[id];
                // Title is the shared alarm caption, the number in brackets and the per-language
                // title, e.g. caption + " [1000] " + "" for FileAccessError.
                string title = this.CmnObjs.CharString.GetString(cCMN_CharString.eId.AlarmDialogTitile) + " [" + define.Number.ToString() + "] " + define.Text[lang].Title;
                cCMN_Dialog.eSymbol symbol = define.Symbol;
                string symbolFileName = this.Symbol2PictFileName(define.Symbol);
                string[] lines = define.Text[lang].Lines;
                string[] btnText = define.Text[lang].BtnText;
                cFormDialog.cDescriptor descriptor = new cFormDialog.cDescriptor(symbol, title, symbolFileName, lines, btnText, define.DefaultBtn, define.ColorDef[lang]);
                cFormDialog dialog = new cFormDialog(descriptor);
                dialog.ShowDialog();
                // Result is the index of the clicked button; an index past BtnResult leaves the
                // response None, and a negative one throws and is caught, also giving None.
                if (dialog.Result < define.BtnResult.Length)
                {
                    response = define.BtnResult[dialog.Result];
                }
            }
            catch
            {
            }
            return response;
        }

        /// <summary>
        /// Log form: always uses text index 0 whatever the current language, and adds one prefix
        /// when inspect_result is true and another otherwise, e.g. prefix + "1000/" + the index-0
        /// line for FileAccessError.
        /// </summary>
        public string Dialog2StringLog(cCMN_Error Err, bool inspect_result)
        {
            return this.Dialog2StringSub(Err, true, inspect_result, true);
        }

        /// <summary>
        /// Display form in the current language with no prefix, e.g. "1011/Input data error." for
        /// InputDataError with English selected.
        /// </summary>
        public string Dialog2String(cCMN_Error Err)
        {
            return this.Dialog2StringSub(Err, false, false, false);
        }

        /// <summary>
        /// Builds a slash-separated string whose layout follows Err.OptMode; empty table lines are
        /// skipped and numbers are padded to four digits. A failed lookup or language index leaves
        /// whatever text was built before the failure, and a mode not handled below returns an
        /// empty string.
        /// </summary>
        public string Dialog2StringSub(cCMN_Error Err, bool forLogmsg, bool inspect_result, bool langJPN)
        {
            string text = string.Empty;
            stDialogDefine define = new stDialogDefine();
            string prefix = string.Empty;
            if (forLogmsg)
            {
                if (inspect_result)
                {
                    prefix = "アラーム登録:";
                }
                else
                {
                    prefix = "ダイアログ応答:";
                }
            }
            int lang;
            switch (Err.OptMode)
            {
                case eCMN_ErrorOptMode.NoOption:
                    try
                    {
                        if (!langJPN)
                        {
                            lang = (int) this.CmnObjs.Language;
                        }
                        else
                        {
                            lang = 0;
                        }
                        define = (stDialogDefine) this.ErrorInfo[Err.ID];
                        // A zero number suppresses both the prefix and the number, so
                        // None produces only its message lines.
                        if (define.Number != 0)
                        {
                            text = prefix + define.Number.ToString("0000");
                        }
                        foreach (string line in define.Text[lang].Lines)
                        {
                            if (line != "")
                            {
                                text = text + "/" + line;
                            }
                        }
                    }
                    catch
                    {
                    }
                    break;

                case eCMN_ErrorOptMode.PostOption:
                    try
                    {
                        if (!langJPN)
                        {
                            lang = (int) this.CmnObjs.Language;
                        }
                        else
                        {
                            lang = 0;
                        }
                        define = (stDialogDefine) this.ErrorInfo[Err.ID];
                        if (define.Number != 0)
                        {
                            text = prefix + define.Number.ToString("0000");
                        }
                        foreach (string line in define.Text[lang].Lines)
                        {
                            if (line != "")
                            {
                                text = text + "/" + line;
                            }
                        }
                    }
                    catch
                    {
                    }
                    // This append sits outside the try, so the option is added even when the
                    // lookup failed, giving e.g. "/X"; with InputDataError in English and OptStr
                    // "X" the result is "1011/Input data error./X".
                    text = text + "/" + Err.OptStr;
                    break;

                case eCMN_ErrorOptMode.PreOption:
                    try
                    {
                        if (!langJPN)
                        {
                            lang = (int) this.CmnObjs.Language;
                        }
                        else
                        {
                            lang = 0;
                        }
                        define = (stDialogDefine) this.ErrorInfo[Err.ID];
                        if (define.Number != 0)
                        {
                            // E.g. ConfirmDelete in English with OptStr "Axis1" gives "1007/Axis1/
                            // Delete./Is it OK ?".
                            text = prefix + define.Number.ToString("0000") + "/" + Err.OptStr;
                        }
                        else
                        {
                            // With no number the option leads the text, since text is still empty
                            // at this point and the prefix is not added.
                            text = text + Err.OptStr;
                        }
                        foreach (string line in define.Text[lang].Lines)
                        {
                            if (line != "")
                            {
                                text = text + "/" + line;
                            }
                        }
                    }
                    catch
                    {
                    }
                    break;

                case eCMN_ErrorOptMode.MultiLineMsg:
                    // No table lookup here: the ID, number and prefix are ignored, and each
                    // non-empty caller line is added after a space, so the result starts with a
                    // space, e.g. " a b".
                    foreach (string line in Err.MultiLineMsg)
                    {
                        if (line != "")
                        {
                            text = text + " " + line;
                        }
                    }
                    break;

                case eCMN_ErrorOptMode.PostOptionWithMultiLine:
                    try
                    {
                        if (!langJPN)
                        {
                            lang = (int) this.CmnObjs.Language;
                        }
                        else
                        {
                            lang = 0;
                        }
                        define = (stDialogDefine) this.ErrorInfo[Err.ID];
                        if (define.Number != 0)
                        {
                            text = prefix + define.Number.ToString("0000");
                        }
                        foreach (string line in define.Text[lang].Lines)
                        {
                            if (line != "")
                            {
                                text = text + "/" + line;
                            }
                        }
                        // E.g. InputDataError in English, OptStr "X" and lines "a", "b" give
                        // "1011/Input data error./X: a b". Unlike PostOption these appends are
                        // inside the try, so a failed lookup leaves the text empty.
                        text = text + "/" + Err.OptStr;
                        text = text + ":";
                        foreach (string line in Err.MultiLineMsg)
                        {
                            if (line != "")
                            {
                                text = text + " " + line;
                            }
                        }
                    }
                    catch
                    {
                    }
                    break;
            }
            return text;
        }

        /// <summary>
        /// Joins the number, padded to four digits even when zero, with every line of the current
        /// language, empty ones included, e.g. "1007/ Delete./Is it OK ?" for ConfirmDelete in
        /// English. There is no try here, so an unknown ID throws to the caller.
        /// </summary>
        public string GetDialogString(eCMN_ErrorID ID)
        {
            string text = string.Empty;
            int lang = (int) this.CmnObjs.Language;
            stDialogDefine define = (stDialogDefine) this.ErrorInfo[ID];
            text = define.Number.ToString("0000");
            foreach (string line in define.Text[lang].Lines)
            {
                text = text + "/" + line;
            }
            return text;
        }

        /// <summary>
        /// Joins only the lines of the current language, with a slash between them and none in
        /// front, e.g. " Delete./Is it OK ?"; no number is added and, as in GetDialogString, errors
        /// reach the caller.
        /// </summary>
        public string GetDialogStringChar(eCMN_ErrorID ID)
        {
            string text = string.Empty;
            int lang = (int) this.CmnObjs.Language;
            stDialogDefine define = (stDialogDefine) this.ErrorInfo[ID];
            int lineIdx = 0;
            foreach (string line in define.Text[lang].Lines)
            {
                // The post-increment makes this true only for the first line.
                if (lineIdx++ <= 0)
                {
                    text = text + line;
                }
                else
                {
                    text = text + "/" + line;
                }
            }
            return text;
        }

        /// <summary>
        /// Shows the table lines with the option glued to the start of the first line; e.g. option
        /// "Axis1" with ConfirmDelete in English gives "Axis1 Delete.", the space coming from the
        /// table text. The title number here is padded to four digits, unlike in ConfirmDialog.
        /// </summary>
        public eCMN_ErrorResponse ConfirmDialogPreOption(eCMN_ErrorID id, string option)
        {
            eCMN_ErrorResponse response = eCMN_ErrorResponse.None;
            try
            {
                int lang = (int) this.CmnObjs.Language;
                stDialogDefine define = (stDialogDefine) this.ErrorInfo[id];
                string title = this.CmnObjs.CharString.GetString(cCMN_CharString.eId.AlarmDialogTitile) + " [" + define.Number.ToString("0000") + "] " + define.Text[lang].Title;
                cCMN_Dialog.eSymbol symbol = define.Symbol;
                string symbolFileName = this.Symbol2PictFileName(define.Symbol);
                string[] lines = define.Text[lang].Lines;
                string[] btnText = define.Text[lang].BtnText;
                cFormDialog.cDescriptor descriptor = new cFormDialog.cDescriptor(symbol, title, symbolFileName, lines, btnText, define.DefaultBtn, define.ColorDef[lang]);
                string[] descLines = descriptor.Lines;
                // The edit is made on the descriptor before the form is built from it, so the form
                // shows the changed first line.
                descLines[0] = option + descLines[0];
                cFormDialog dialog = new cFormDialog(descriptor);
                dialog.ShowDialog();
                if (dialog.Result < define.BtnResult.Length)
                {
                    response = define.BtnResult[dialog.Result];
                }
            }
            catch
            {
            }
            return response;
        }

        /// <summary>
        /// The option follows the table lines on a line of its own, as Dialog2StringSub puts it
        /// after them, e.g. "Input data error." then "Id".
        /// </summary>
        public eCMN_ErrorResponse ConfirmDialogPostOption(eCMN_ErrorID id, string option)
        {
            return this.ConfirmDialogMultiLineMsg(id, new string[] { option });
        }

        /// <summary>
        /// Table lines, then the option, then the caller's lines.
        /// </summary>
        public eCMN_ErrorResponse PostOptionWithMultiLine(eCMN_ErrorID id, string option, string[] msg)
        {
            // msg is read outside any try, so a null msg throws to the caller instead of returning
            // None. E.g. option "X" and msg {"a","b"} give {"X","a","b"}, which
            // ConfirmDialogMultiLineMsg puts after the table lines.
            string[] lines = new string[msg.Length + 1];
            lines[0] = option;
            msg.CopyTo(lines, 1);
            return this.ConfirmDialogMultiLineMsg(id, lines);
        }

        /// <summary>
        /// Appends the option in parentheses to the second line, so it needs an entry with at least
        /// two lines in the current language. Of the table's entries, only ConfirmDelete, and
        /// MultiExecError at index 0, qualify; the others throw on the index and return None
        /// without showing a dialog.
        /// </summary>
        public eCMN_ErrorResponse ConfirmDialogNewLineOption(eCMN_ErrorID id, string option)
        {
            eCMN_ErrorResponse response = eCMN_ErrorResponse.None;
            try
            {
                int lang = (int) this.CmnObjs.Language;
                stDialogDefine define = (stDialogDefine) this.ErrorInfo[id];
                string title = this.CmnObjs.CharString.GetString(cCMN_CharString.eId.AlarmDialogTitile) + " [" + define.Number.ToString("0000") + "] " + define.Text[lang].Title;
                cCMN_Dialog.eSymbol symbol = define.Symbol;
                string symbolFileName = this.Symbol2PictFileName(define.Symbol);
                string[] lines = define.Text[lang].Lines;
                string[] btnText = define.Text[lang].BtnText;
                cFormDialog.cDescriptor descriptor = new cFormDialog.cDescriptor(symbol, title, symbolFileName, lines, btnText, define.DefaultBtn, define.ColorDef[lang]);
                string[] descLines = descriptor.Lines;
                descLines[1] = descLines[1] + "(" + option + ")";
                // Raises the descriptor's line count by one after the second line has been edited.
                descriptor.LineCount += 1;
                cFormDialog dialog = new cFormDialog(descriptor);
                dialog.ShowDialog();
                if (dialog.Result < define.BtnResult.Length)
                {
                    response = define.BtnResult[dialog.Result];
                }
            }
            catch
            {
            }
            return response;
        }

        /// <summary>
        /// Shows the table lines followed by the caller's lines in one array; e.g. InputDataError
        /// with msg {"X"} shows "Input data error." then "X". A null msg throws inside the try and
        /// returns None.
        /// </summary>
        public eCMN_ErrorResponse ConfirmDialogMultiLineMsg(eCMN_ErrorID id, string[] msg)
        {
            eCMN_ErrorResponse response = eCMN_ErrorResponse.None;
            try
            {
                int lang = (int) this.CmnObjs.Language;
                stDialogDefine define = (stDialogDefine) this.ErrorInfo[id];
                // The number is unpadded here, so None shows [0] where the padded titles show
                // [0000].
                string title = this.CmnObjs.CharString.GetString(cCMN_CharString.eId.AlarmDialogTitile) + " [" + define.Number.ToString() + "] " + define.Text[lang].Title;
                string[] lines = new string[msg.Length + define.Text[lang].Lines.Length];
                int lineCount = 0;
                string[] source = define.Text[lang].Lines;
                for (int i = 0; i < source.Length; i++)
                {
                    lines[lineCount++] = source[i];
                }
                source = msg;
                for (int i = 0; i < source.Length; i++)
                {
                    lines[lineCount++] = source[i];
                }
                cCMN_Dialog.eSymbol symbol = define.Symbol;
                string symbolFileName = this.Symbol2PictFileName(define.Symbol);
                string[] btnText = define.Text[lang].BtnText;
                cFormDialog.cDescriptor descriptor = new cFormDialog.cDescriptor(symbol, title, symbolFileName, lines, btnText, define.DefaultBtn, define.ColorDef[lang]);
                cFormDialog dialog = new cFormDialog(descriptor);
                dialog.ShowDialog();
                if (dialog.Result < define.BtnResult.Length)
                {
                    response = define.BtnResult[dialog.Result];
                }
            }
            catch
            {
            }
            return response;
        }

        /// <summary>
        /// Maps each symbol to a picture file in the application's symbol folder; Error uses the
        /// fatal-error picture. All six enum members have a case, so the empty string comes back
        /// only for a value outside the enum.
        /// </summary>
        private string Symbol2PictFileName(cCMN_Dialog.eSymbol sym)
        {
            string path = string.Empty;
            switch (sym)
            {
                case cCMN_Dialog.eSymbol.NG:
                    return Path.Combine(this.CmnObjs.AppInfo.PictSymFolder, "NG100x100.png");

                case cCMN_Dialog.eSymbol.Information:
                    return Path.Combine(this.CmnObjs.AppInfo.PictSymFolder, "Information.png");

                case cCMN_Dialog.eSymbol.Warning:
                    return Path.Combine(this.CmnObjs.AppInfo.PictSymFolder, "Warning.png");

                case cCMN_Dialog.eSymbol.OK:
                    return Path.Combine(this.CmnObjs.AppInfo.PictSymFolder, "OK100x100.png");

                case cCMN_Dialog.eSymbol.Complete:
                    return Path.Combine(this.CmnObjs.AppInfo.PictSymFolder, "Complete.png");

                case cCMN_Dialog.eSymbol.Error:
                    return Path.Combine(this.CmnObjs.AppInfo.PictSymFolder, "FatalError.png");
            }
            return path;
        }

        /// <summary>
        /// Per-language colour setting handed unchanged to the dialog descriptor; every table entry
        /// sets Enable to false with a black colour.
        /// </summary>
        public struct stColorDef
        {
            public bool Enable;
            public int Pos;
            public int Length;
            public Color Color;
            public stColorDef(bool Enable, int Pos, int Length, Color Color)
            {
                this.Enable = Enable;
                this.Pos = Pos;
                this.Length = Length;
                this.Color = Color;
            }
        }

        /// <summary>
        /// One dialog entry. Text and ColorDef are indexed by language and BtnResult by the button
        /// index the form returns; DefaultBtn is 0 in every table entry. Number appears in titles
        /// and strings, and a zero value suppresses it in Dialog2StringSub.
        /// </summary>
        public struct stDialogDefine
        {
            public eCMN_ErrorID Id;
            public int Number;
            public cCMN_Dialog.eSymbol Symbol;
            public cCMN_Dialog.stDialogText[] Text;
            public eCMN_ErrorResponse[] BtnResult;
            public int DefaultBtn;
            public cCMN_Dialog.stColorDef[] ColorDef;
            public stDialogDefine(eCMN_ErrorID Id, int Number, cCMN_Dialog.eSymbol Symbol, cCMN_Dialog.stDialogText[] Text, eCMN_ErrorResponse[] BtnResult, int DefaultBtn, cCMN_Dialog.stColorDef[] ColorDef)
            {
                this.Id = Id;
                this.Number = Number;
                this.Symbol = Symbol;
                this.Text = Text;
                this.BtnResult = BtnResult;
                this.DefaultBtn = DefaultBtn;
                this.ColorDef = ColorDef;
            }
        }

        /// <summary>
        /// Texts for one language; Title is empty in every table entry, so dialog titles end after
        /// the bracketed number.
        /// </summary>
        public struct stDialogText
        {
            public string Title;
            public string[] Lines;
            public string[] BtnText;
            public stDialogText(string Title, string[] Lines, string[] BtnText)
            {
                this.Title = Title;
                this.Lines = Lines;
                this.BtnText = BtnText;
            }
        }

        /// <summary>
        /// Complete is the first member, so a default stDialogDefine carries this symbol.
        /// </summary>
        public enum eSymbol
        {
            Complete,
            Error,
            Information,
            Warning,
            OK,
            NG
        }
    }
}
