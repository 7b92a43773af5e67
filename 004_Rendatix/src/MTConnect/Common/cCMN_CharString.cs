/*
 * Returns user-interface strings by identifier in the current language, from a table holding one
 * text per language for each identifier.
 */
namespace Rendatix.MtConnect.Common
{
    public class cCMN_CharString
    {
        public enum eId
        {
            Null = 0,
            AlarmDialogTitile,
            Add, //新規追加/ADD
            Edit, //編集/EDIT
             Exec, //実行中/Exec.
            AdapterError, //アダプタエラー/Adapter error.
            CommError, //通信エラー/Comm. error
             ReceiveDataError, //受信データエラー/Receive data error.
            FileAccessError, // ファイルアクセスエラー/File access error.
            WorkingFolderNotExist, // フォルダアクセスエラー/Folder access error.
            Waiting, // 待機中/Waiting...
        }

        public struct stStringDefine
        {
            public eId Id;
            public string[] Text;
            public stStringDefine(eId Id, string[] Text)
            {
                this.Id = Id;
                this.Text = Text;
            }
        }
        /// <summary>
        /// Rows are found by the enum's integer value, so they must stay in eId order. Each row
        /// holds one text per language, with Japanese first.
        /// </summary>
        private stStringDefine[] StringDefineTable = new stStringDefine[]{
        new stStringDefine(eId.Null,new string[]{"",""}),
        new stStringDefine(eId.AlarmDialogTitile,new string[]{"Rendatix MTConnect ","Rendatix MTConnect "}),
        new stStringDefine(eId.Add,new string[]{"新規追加","ADD"}),
        new stStringDefine(eId.Edit,new string[]{"編集","EDIT"}),
        new stStringDefine(eId.Exec,new string[]{"実行中","Exec."}),
        new stStringDefine(eId.AdapterError,new string[]{"アダプタエラー","Adapter error."}),
        new stStringDefine(eId.CommError,new string[]{"通信エラー","Comm. error."}),
        new stStringDefine(eId.ReceiveDataError,new string[]{"受信データエラー","Receive data error."}),
        new stStringDefine(eId.FileAccessError,new string[]{"ファイルアクセスエラー","File access error."}),
        new stStringDefine(eId.WorkingFolderNotExist,new string[]{"フォルダアクセスエラー","Folder access error."}),
        new stStringDefine(eId.Waiting,new string[]{"待機中","Waiting..."}),
        };
 
        public eCMN_Language Language = eCMN_Language.Japanese;

        public string GetString(eId id)
        {
            string ret = string.Empty;

            try
            {
                // Language's integer value picks the column; a value past the row's texts leaves
                // the empty string.
                int lang = (int)Language;
                int d_id = (int)id;
                // An identifier outside the table makes the index throw, and the catch leaves the
                // empty string.
                stStringDefine sd = StringDefineTable[(int)id];
                if (lang < sd.Text.Length)
                {
                    ret = sd.Text[lang];
                }
            }
            catch
            {
                //nop
            }
            return ret;
        }
        // リストから日本語の文字列を取り出す
        public string GetStringJPN(eId id)
        {
            string ret = string.Empty;

            try
            {
                int d_id = (int)id;
                stStringDefine sd = StringDefineTable[(int)id];
                // Always takes column 0, whatever Language is set to.
                ret = sd.Text[0];
            }
            catch
            {
                //nop
            }
            return ret;

        }

    }
}
