/*
 * Reads a CSV-style counter file through the base class and returns its fields as int or double by
 * ID. FieldTable maps each of the 32 eID values to a record symbol and a position: NC_1 to NC_4
 * use A01 to A04, CONV_1 to CONV_4 use B01 to B04, and positions 1 to 4 in each record hold COUNT,
 * CURRENT, FINISH and NOTICE. The constructor copies the table into the FieldInfo hashtable, and
 * Load hands LoadArrayList to the base-class loader. Both GetFieldValue overloads then look up the
 * ID, fetch the text from LoadArrayList and parse it. On failure neither overload touches Val, so
 * the caller's previous value survives.
 */
using System.Collections;

namespace Rendatix.MtConnect.Files
{
    /// <summary>
    ///     工程変換カウンタ−判定ファイル
    /// </summary>
    public class cFILES_Wkcntr_C00 : cFILES_CsvFilesBase
    {
        /// <summary>
        /// 定義フィールドのＩＤ
        /// </summary>
        public enum eID
        {
            /// <summary>
            /// Each group holds four IDs in the order COUNT, CURRENT, FINISH, NOTICE, and that
            /// order matches positions 1 to 4 of the group's record in FieldTable.
            /// </summary>
            NC_1_COUNT,
            NC_1_CURRENT,
            NC_1_FINISH,
            NC_1_NOTICE,

            NC_2_COUNT,
            NC_2_CURRENT,
            NC_2_FINISH,
            NC_2_NOTICE,

            NC_3_COUNT,
            NC_3_CURRENT,
            NC_3_FINISH,
            NC_3_NOTICE,

            NC_4_COUNT,
            NC_4_CURRENT,
            NC_4_FINISH,
            NC_4_NOTICE,

            /// <summary>
            /// The CONV groups come after the NC groups and map to B-records, not A-records; e.g.
            /// CONV_2_FINISH is record "B02", position 3.
            /// </summary>
            CONV_1_COUNT,
            CONV_1_CURRENT,
            CONV_1_FINISH,
            CONV_1_NOTICE,

            CONV_2_COUNT,
            CONV_2_CURRENT,
            CONV_2_FINISH,
            CONV_2_NOTICE,

            CONV_3_COUNT,
            CONV_3_CURRENT,
            CONV_3_FINISH,
            CONV_3_NOTICE,

            CONV_4_COUNT,
            CONV_4_CURRENT,
            CONV_4_FINISH,
            CONV_4_NOTICE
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
					new stField(eID.NC_1_COUNT			,"A01",	1	),
					new stField(eID.NC_1_CURRENT		,"A01", 2	),
					new stField(eID.NC_1_FINISH			,"A01", 3	),
					new stField(eID.NC_1_NOTICE			,"A01", 4	),

					new stField(eID.NC_2_COUNT			,"A02", 1	),
					new stField(eID.NC_2_CURRENT		,"A02", 2	),
					new stField(eID.NC_2_FINISH			,"A02", 3	),
					new stField(eID.NC_2_NOTICE			,"A02", 4	),

					new stField(eID.NC_3_COUNT			,"A03", 1	),
					new stField(eID.NC_3_CURRENT		,"A03", 2	),
					new stField(eID.NC_3_FINISH			,"A03", 3	),
					new stField(eID.NC_3_NOTICE			,"A03", 4	),

					new stField(eID.NC_4_COUNT			,"A04", 1	),
					new stField(eID.NC_4_CURRENT		,"A04", 2	),
					new stField(eID.NC_4_FINISH			,"A04", 3	),
					new stField(eID.NC_4_NOTICE			,"A04", 4	),

					new stField(eID.CONV_1_COUNT		,"B01", 1	),
					new stField(eID.CONV_1_CURRENT		,"B01", 2	),
					new stField(eID.CONV_1_FINISH		,"B01", 3	),
					new stField(eID.CONV_1_NOTICE		,"B01", 4	),

					new stField(eID.CONV_2_COUNT		,"B02", 1	),
					new stField(eID.CONV_2_CURRENT		,"B02", 2	),
					new stField(eID.CONV_2_FINISH		,"B02", 3	),
					new stField(eID.CONV_2_NOTICE		,"B02", 4	),

					new stField(eID.CONV_3_COUNT		,"B03", 1	),
					new stField(eID.CONV_3_CURRENT		,"B03", 2	),
					new stField(eID.CONV_3_FINISH		,"B03", 3	),
					new stField(eID.CONV_3_NOTICE		,"B03", 4	),

					new stField(eID.CONV_4_COUNT		,"B04", 1	),
					new stField(eID.CONV_4_CURRENT		,"B04", 2	),
					new stField(eID.CONV_4_FINISH		,"B04", 3	),
					new stField(eID.CONV_4_NOTICE		,"B04", 4	),
            	};

        /// <summary>
        /// フィールド情報一覧(eID -> stField)
        /// </summary>
        private Hashtable FieldInfo = new Hashtable();

        /// <summary>
        ///     コンストラクタ(パラメータなし)。
        /// </summary>
        public cFILES_Wkcntr_C00()
        {
            LoadArrayList = new ArrayList(); // マクロ呼出結果格納エリアの確保

            // FieldInfo is filled only here, so later edits to the public FieldTable go unseen; a
            // repeated ID makes Hashtable.Add throw ArgumentException and the constructor fails.
            FieldInfo.Clear();
            foreach (stField fld in FieldTable) FieldInfo.Add(fld.ID, fld);
        }
        /// <summary>
        ///     ファイルをロードする。
        /// </summary>
        /// <param name="FileName">ファイル名(フルパス)</param>
        /// <returns>読込みの成否(T = 成功/F = 失敗)</returns>
        public bool Load(string FileName)
        {
            // LoadArrayList goes by ref to the base-class loader, which may fill or replace it;
            // the loader's bool is the result.
            bool ret = Load_FileToArrayList(FileName, ref LoadArrayList);
            return ret;
        }
        /// <summary>
        ///     ファイルから指定IDのフィールド値を取得する。
        ///     実数
        ///     ※書式:[--]9[.99]
        /// </summary>
        /// <param name="ID">フィールドID</param>
        /// <param name="Val">値</param>
        /// <returns>処理の成否</returns>
        public bool GetFieldValue(eID ID, ref double Val)
        {
            bool ret = true;
            string FieldValue = string.Empty;

            try
            {
                // If an ID is not in FieldInfo, the lookup gives null, and unboxing null to
                // stField throws NullReferenceException; the catch turns that into false.
                stField Fld = (stField)FieldInfo[ID];

                // 文字列として値を取得する
                if (GetFiledValue(Fld.Symbol, Fld.Pos, ref LoadArrayList, ref FieldValue))
                {
                    // double.Parse uses the current culture's number format, so "12.5" gives 12.5
                    // where the decimal point is '.'. Unparsable text goes to the catch and
                    // returns false with Val left as the caller passed it.
                    Val = double.Parse(FieldValue); // 文字をdoubleに変換する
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
        /// <summary>
        ///     ファイルから指定IDのフィールド値を取得する。
        ///     整数
        ///     ※書式:9
        /// </summary>
        /// <param name="ID">フィールドID</param>
        /// <param name="Val">値</param>
        /// <returns>処理の成否</returns>
        public bool GetFieldValue(eID ID, ref int Val)
        {
            bool ret = true;
            string FieldValue = string.Empty;

            try
            {
                // This overload does the same lookup as the double one but is for fields written
                // as whole numbers.
                stField Fld = (stField)FieldInfo[ID];

                // 文字列として値を取得する
                if (GetFiledValue(Fld.Symbol, Fld.Pos, ref LoadArrayList, ref FieldValue))
                {
                    // int.Parse rejects fractional text such as "12.5" and throws, so a field that
                    // may hold a fraction must be read with the double overload. On any failure
                    // Val keeps its incoming value.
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
