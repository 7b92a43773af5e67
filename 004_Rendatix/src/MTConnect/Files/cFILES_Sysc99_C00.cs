/*
 * Reads a CSV-style file through the base class and returns integer fields by ID. FieldTable maps
 * each eID to a record symbol and a position in that record. The constructor copies the table into
 * the FieldInfo hashtable, Load hands LoadArrayList to the base-class loader, and GetFieldValue
 * looks up the ID, asks GetFiledValue for the text at that symbol and position in LoadArrayList,
 * and parses it as an int. GetFieldValue reads whatever LoadArrayList holds after Load; before any
 * Load it is the empty list made by the constructor.
 */
using System.Collections;

namespace Rendatix.MtConnect.Files
{
    /// <summary>
    ///     工程変換ファイル
    /// </summary>
    public class cFILES_Sysc99_C00 : cFILES_CsvFilesBase
    {
        /// <summary>
        /// 定義フィールドのＩＤ
        /// </summary>
        public enum eID
        {
            /// <summary>
            ///     ワークコードＤＢ数
            /// </summary>
            DbNumWorkCod_M,
            /// <summary>
            ///     マクロ変数DB数
            /// </summary>
            DbNumMacro_M,
            /// <summary>
            ///     ワークコード
            /// </summary>
            DbNumWorkCod_I,
            /// <summary>
            ///     マクロ変数DB数
            /// </summary>
            DbNumMacro_I,
            /// <summary>
            /// 割出テーブル現在単位
            /// </summary>
            CurrUnit
        }

        /// <summary>
        /// 定義フィールド
        /// </summary>
        public struct stField
        {
            /// <summary>
            /// ＩＤ
            /// </summary>
            public eID ID;
            /// <summary>
            /// シンボル名
            /// </summary>
            public string Symbol;
            /// <summary>
            /// フィールドCSV上の位置
            /// </summary>
            public int Pos;

            /// <summary>
            /// 定義フィールド
            /// </summary>
            /// <remarks>
            /// ID、シンボル名、フィールドCSV上の位置を使用して初期状態を設定します。
            /// </remarks>
            public stField(eID ID, string Symbol, int Pos)
            {
                this.ID = ID;
                this.Symbol = Symbol;
                this.Pos = Pos;
            }
        }

        /// <summary>
        /// 読込み結果格納エリア
        /// </summary>
        public ArrayList LoadArrayList;

        /// <summary>
        /// 順番は、定義ＩＤの順
        /// </summary>
        public stField[] FieldTable = new stField[]
				{
					new stField(eID.DbNumWorkCod_M					,"D01",	1	),
					new stField(eID.DbNumMacro_M					,"D01", 3	),
					new stField(eID.DbNumWorkCod_I					,"D01", 7	),
					new stField(eID.DbNumMacro_I					,"D01", 9	),
                    new stField(eID.CurrUnit                        ,"U01", 1	),
				};

        /// <summary>
        /// フィールド情報一覧(eID -> stField)
        /// </summary>
        private Hashtable FieldInfo = new Hashtable();

        /// <summary>
        ///     コンストラクタ(パラメータなし)
        /// </summary>
        public cFILES_Sysc99_C00()
        {
            LoadArrayList = new ArrayList(); // マクロ呼出結果格納エリアの確保

            // FieldInfo is built only here, so later changes to the public FieldTable are not seen
            // by GetFieldValue; Hashtable.Add throws ArgumentException on a repeated key, so each
            // eID may appear only once in FieldTable or construction fails.
            FieldInfo.Clear();
            foreach (stField fld in FieldTable) FieldInfo.Add(fld.ID, fld);
        }
        /// <summary>
        ///     ファイルをロードする。
        /// </summary>
        /// <param name="FileName">ファイル名(フルパス)</param>
        /// <returns>読込みの成否</returns>
        public bool Load(string FileName)
        {
            bool ret = true;
            string FieldValue = string.Empty;
            string teststr = string.Empty;

            // The base-class loader gets LoadArrayList by ref, so it may fill or replace the list;
            // its bool is returned unchanged.
            ret = Load_FileToArrayList(FileName, ref LoadArrayList);
            return ret;
        }
        /// <summary>
        ///     ファイルから指定IDのフィールド値を取得する。
        /// </summary>
        /// <param name="ID">フィールドID</param>
        /// <param name="Val">値</param>
        /// <returns>処理の成否</returns>
        public bool GetFieldValue(eID ID, ref int Val)
        {
            bool ret = true;
            string FieldValue = string.Empty;
            // Val is set to 0 before anything can fail, so every false return leaves the caller
            // holding 0.
            Val = 0;

            try
            {
                // An ID missing from FieldInfo yields null, and unboxing null to stField throws
                // NullReferenceException, which the catch below turns into false.
                stField Fld = (stField)FieldInfo[ID];

                // 文字列として値を取得する
                if (GetFiledValue(Fld.Symbol, Fld.Pos, ref LoadArrayList, ref FieldValue))
                {
                    // int.Parse throws on non-numeric or out-of-range text, and the catch reports
                    // that as false with Val still 0; e.g. DbNumMacro_M reads symbol "D01",
                    // position 3, and the text "12" gives Val 12.
                    Val = int.Parse(FieldValue);    // 文字をintに変換する
                    ret = true;
                }
                else
                {
                    ret = false;
                }
            }
            catch
            {
                ret = false;
            }

            return ret;
        }
    }
}
