/*
 * Carries one error: its ID, an option mode, an optional string, optional display lines and a
 * response. The four constructors differ only in which of OptStr and MultiLineMsg they fill.
 * Responce starts at None in every constructor and nothing here changes it.
 */
namespace Rendatix.MtConnect.Common
{
    public class cCMN_Error
    {
        //property ********************************************************************

        public eCMN_ErrorID ID;                        //Error ID (ErrorType)
        public eCMN_ErrorOptMode OptMode;              //OptMode
        public string OptStr;                          //応答時文字列オプション
        public eCMN_ErrorResponse Responce;            //応答

        public string[] MultiLineMsg;                  //応答表示行の配列

        //constractor ********************************************************************
        public cCMN_Error()
        {
            this.ID = eCMN_ErrorID.None;
            this.OptMode = eCMN_ErrorOptMode.NoOption;
            this.OptStr = string.Empty;
            this.Responce = eCMN_ErrorResponse.None;
        }

        //constractor (string)
        public cCMN_Error(eCMN_ErrorID ID, eCMN_ErrorOptMode OptMode, string OptStr)
        {
            this.ID = ID;
            this.OptMode = OptMode;
            this.OptStr = OptStr;
            //== 初期値
            this.Responce = eCMN_ErrorResponse.None;
        }

        //constractor (multi-line msg array)
        public cCMN_Error(eCMN_ErrorID ID, eCMN_ErrorOptMode OptMode, string[] MultiLineMsg)
        {
            this.ID = ID;
            this.OptMode = OptMode;
            
            //メッセージ配列内容をコピー
            this.MultiLineMsg = new string[MultiLineMsg.Length];
            for (int i = 0; i < MultiLineMsg.Length; i++)
            {
                this.MultiLineMsg[i] = MultiLineMsg[i];
            }

            //== 初期値
            this.Responce = eCMN_ErrorResponse.None;
        }

        //constractor (multi-line msg array)
        public cCMN_Error(eCMN_ErrorID ID, eCMN_ErrorOptMode OptMode, string OptStr, string[] MultiLineMsg)
        {
            this.ID = ID;
            this.OptMode = OptMode;
            this.OptStr = OptStr;

            //メッセージ配列内容をコピー
            this.MultiLineMsg = new string[MultiLineMsg.Length];
            for (int i = 0; i < MultiLineMsg.Length; i++)
            {
                this.MultiLineMsg[i] = MultiLineMsg[i];
            }

            //== 初期値
            this.Responce = eCMN_ErrorResponse.None;
        }
 
    }
}
