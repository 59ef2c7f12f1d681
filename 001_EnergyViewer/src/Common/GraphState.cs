/*
 * GraphState keeps a graph's display settings, which are pattern, range, period, target date, the
 * selected channel table and a list of per-axis GraphAxisState entries. It is written to and read
 * from XML through XmlSerializer attributes, with DbPath left out. It is filled from an XML
 * string, from a start and end date whose span picks the range, or by copying another instance.
 * Copy and CopyFrom duplicate the channel table and each axis entry so the two instances change
 * independently. UpdateChannel and IsUpdateChannel match incoming channel rows to stored ones by
 * three key columns, the first to overwrite descriptive fields and the second to report whether
 * any differ.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Data;
using System.Windows.Forms;

namespace EnergyViewer.Common
{
    /// <summary>
    /// グラフ表示設定
    /// </summary>
    [XmlRoot("graphstate")]
    public class GraphState
    {
        /// <summary>
        /// Only DbPath is excluded from XML, so a state restored from XML keeps the path it already
        /// had.
        /// </summary>
        private String dbpath = String.Empty;
        /// <summary>
        /// Defaults are Range.Date, the first enum members Sum and Date30 for pattern and period,
        /// and DateTime.MinValue for the date.
        /// </summary>
        private Range range = Range.Date;
        private Pattern pattern;
        private DateRange daterange;
        private DateTime currentdate = DateTime.MinValue;
        /// <summary>
        /// Starts as an empty table, which IsUpdateChannel treats as nothing to compare against.
        /// </summary>
        private DataTable dtChannel = new DataTable();
        private List<GraphAxisState> axisStateList = new List<GraphAxisState>();

        /// <summary>
        /// DB格納パスを取得・設定
        /// </summary>
        [XmlIgnore()]  
        public string DbPath
        {
            get { return dbpath; }
            set { dbpath = value; }
        }

        /// <summary>
        /// グラフ描画状態を取得・設定
        /// </summary>
        [XmlElement("pattern_state")]
        public Pattern PatternState
        {
            get { return pattern; }
            set { pattern = value; }
        }

        /// <summary>
        /// データ表示範囲を取得・設定
        /// </summary>
        [XmlElement("range_state")]
        public Range RangeState
        {
            get { return range; }
            set { range = value; }
        }

        /// <summary>
        /// データ表示期間を取得・設定
        /// </summary>
        [XmlElement("daterange_state")]
        public DateRange DateRangeState
        {
            get { return daterange; }
            set { daterange = value; }
        }

        /// <summary>
        /// 対象年月日を取得・設定
        /// </summary>
        [XmlElement("date_state")]
        public DateTime DateState
        {
            get { return currentdate; }
            set { currentdate = value; }
        }

        /// <summary>
        /// データ項目情報を取得・設定
        /// </summary>
        [XmlElement("channel_state")]
        public DataTable DtChannel
        {
            get { return dtChannel; }
            set { dtChannel = value; }
        }

        /// <summary>
        /// 座標の表示設定を取得・設定
        /// </summary>
        public List<GraphAxisState> AxisStateList
        {
            // Has no XmlElement attribute, so XmlSerializer writes it under its property name.
            get { return axisStateList; }
            set { axisStateList = value; }
        }

        /// <summary>
        /// デフォルトのコンストラクタ
        /// </summary>
        public GraphState()
        {
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="dbpath">DB格納パス</param>
        public GraphState(string dbpath)
            : this()
        {
            this.dbpath = dbpath;
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="dbpath">DB格納パス</param>
        /// <param name="pattern">表示状態</param>
        /// <param name="range">表示範囲</param>
        /// <param name="daterange">表示期間</param>
        public GraphState(string dbpath, Pattern pattern, Range range, DateRange daterange)
            : this()
        {
            this.dbpath = dbpath;
            this.pattern = pattern;
            this.range = range;
            this.daterange = daterange;
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="dbpath">DB格納パス</param>
        /// <param name="pattern">表示状態</param>
        /// <param name="range">表示範囲</param>
        /// <param name="daterange">表示期間</param>
        /// <param name="axisStateList">座標表示設定</param>
        public GraphState(string dbpath, Pattern pattern, Range range, DateRange daterange, List<GraphAxisState> axisStateList)
            : this()
        {
            this.dbpath = dbpath;
            this.pattern = pattern;
            this.range = range;
            this.daterange = daterange;
            // The passed list is deep-copied, so later changes to the caller's list or its entries
            // do not reach this state; the other constructors keep the default empty list.
            this.axisStateList = CopyAxisStateListFrom(axisStateList);
        }

        /// <summary>
        /// グラフ状態情報をＸＭＬから復元
        /// </summary>
        /// <param name="xml">ＸＭＬ</param>
        public void SetState(String xml)
        {

            // A null or empty string leaves every field unchanged.
            if (String.IsNullOrEmpty(xml) == false)
            {
                try
                {
                    // DbPath is not restored, and DtChannel and AxisStateList take the
                    // deserialized objects directly rather than copies. A deserialization error is
                    // rethrown before anything has been assigned.
                    GraphState gs = XMLUtil.DeserializeFromString<GraphState>(xml);
                    this.PatternState = gs.PatternState;		// 表示状態
                    this.RangeState = gs.RangeState;			// 表示範囲
                    this.DateRangeState = gs.DateRangeState;		// 表示期間
                    this.DateState = gs.DateState;			// 表示対象日
                    this.DtChannel = gs.DtChannel;			// 表示対象項目

                    this.AxisStateList = gs.AxisStateList;              // 座標の表示設定　
                }
                catch (Exception)
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// グラフ状態情報を開始日と終了日から設定
        /// </summary>
        /// <param name="start">開始日(hh, hh:mm or yyyy/MM/dd HH:mm)</param>
        /// <param name="end">終了日(hh, hh:mm or yyyy/MM/dd HH:mm)</param>
        public void SetState(String start, String end)
        {
            try
            {
                // A missing start or end defaults to the current time, so with both missing the
                // span is near zero and the range becomes Hour.
                DateTime dtstart =DateTime.Now;
                DateTime dtend = DateTime.Now;

                String parseformat = Constants.GRAPH_DATE_FORMAT;
                if (!String.IsNullOrEmpty(start))
                {
                    // Each string must match Constants.GRAPH_DATE_FORMAT exactly, under the
                    // current culture. A mismatch throws FormatException, which is rethrown before
                    // any property has changed.
                    dtstart = DateTime.ParseExact(start, parseformat, null);
                }
                if (!String.IsNullOrEmpty(end))
                {
                    dtend = DateTime.ParseExact(end, parseformat, null);
                }

                TimeSpan ts = dtend - dtstart;

                // Spans under two hours choose Hour, including negative spans where end precedes
                // start; 09:00 to 10:30 is 5400 seconds, so it gives Hour.
                if (ts.TotalSeconds < 2 * 60 * 60)  //7200秒
                {
                    this.RangeState = Range.Hour;
                }
                else if (ts.TotalDays < 2)
                {
                    // Two hours up to, but not including, two days choose Date.
                    this.RangeState = Range.Date;
                }
                else
                {
                    // Longer spans compare against start plus two calendar months. Jan 1 to Jan 20
                    // gives Month, while Jan 1 to Mar 15 reaches past Mar 1 and gives Year. Minute
                    // is never chosen here.
                    DateTime dt = dtstart.AddMonths(2);
                    if (dtend < dt)
                    {
                        this.RangeState = Range.Month;
                    }
                    else
                    {
                        this.RangeState = Range.Year;
                    }
                }

                // Pattern and period are reset to Sum and Date30 whatever they were before. The
                // date becomes the start, and DtChannel and AxisStateList are left untouched.
                this.PatternState = Pattern.Sum;// 表示状態
                this.DateRangeState = DateRange.Date30;	// 表示期間
                this.DateState = dtstart;	// 表示対象日
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// 指定されたGraphStateの設定をこのインスタンスへコピー
        /// </summary>
        /// <param name="gs">コピー元のGraphState</param>
        public void CopyFrom(GraphState gs)
        {
            this.PatternState = gs.PatternState;			// 表示状態
            this.RangeState = gs.RangeState;				// 表示範囲
            this.DateRangeState = gs.DateRangeState;			// 表示期間
            this.DateState = gs.DateState;				// 表示対象日
            // DtChannel is duplicated with DataTable.Copy and the axis list entry by entry, so
            // neither is shared; the remaining values are enums, a DateTime and a string.
            this.DtChannel = gs.DtChannel.Copy();			// 表示対象項目
            this.DbPath = gs.DbPath;					// DB格納パス

            this.AxisStateList = CopyAxisStateListFrom(gs.AxisStateList);
        }

        /// <summary>
        /// このインスタンスを複製
        /// </summary>
        public GraphState Copy()
        {
            // Copy relies on CopyFrom setting every field, including DbPath.
            GraphState gs = new GraphState();
            gs.CopyFrom(this);
            return gs;
        }

        /// <summary>
        /// データチャンネルを更新
        /// </summary>
        /// <param name="dt">チャンネルテーブル</param>
        public void UpdateChannel(DataTable dt)
        {
            // For each incoming row, the first stored row with the same epc_place_id, place_id and
            // channel_type gets the label, exchange rate and data type copied over. Incoming rows
            // without a match are skipped, and no rows are added or removed.
            foreach (DataRow r in dt.Rows)
            {
                String filter = "epc_place_id = '{0}' and place_id = '{1}' and channel_type = '{2}'";
                filter = String.Format(filter
                                        , r["epc_place_id"].ToString()
                                        , r["place_id"].ToString()
                                        , r["channel_type"].ToString());
                DataRow[] rows = this.DtChannel.Select(filter);
                if (rows.Length > 0)
                {
                    rows[0]["channel_user_label"] = r["channel_user_label"];
                    rows[0]["exchange_rate"] = r["exchange_rate"];
                    rows[0]["data_type_id"] = r["data_type_id"];
                }
            }
        }

        /// <summary>
        /// データチャンネルを更新するのか
        /// </summary>
        /// <param name="dt">チャンネルテーブル</param>
        /// <returns>更新が必要かどうか</returns>
        public bool IsUpdateChannel(DataTable dt)
        {
            // An empty stored table reports that no update is needed, even when dt has rows.
            if (this.dtChannel.Rows.Count == 0)
            {
                return false;
            }
            // A differing row count alone means an update is needed.
            if (this.dtChannel.Rows.Count != dt.Rows.Count)
            {
                return true;
            }
            // Each incoming row must find a stored row with the same three key columns. Label and
            // data type are compared ignoring case, and exchange rate by its string form. The
            // first difference or missing match returns true.
            foreach (DataRow r in dt.Rows)
            {
                String filter = "epc_place_id = '{0}' and place_id = '{1}' and channel_type = '{2}'";
                filter = String.Format(filter
                                        , r["epc_place_id"].ToString()
                                        , r["place_id"].ToString()
                                        , r["channel_type"].ToString());
                DataRow[] rows = this.DtChannel.Select(filter);
                if (rows.Length > 0)
                {
                    if (rows[0]["channel_user_label"].ToString().ToLower() != r["channel_user_label"].ToString().ToLower())
                    {
                        return true;
                    }
                    if (rows[0]["exchange_rate"].ToString() != r["exchange_rate"].ToString())
                    {
                        return true;
                    }
                    if (rows[0]["data_type_id"].ToString().ToLower() != r["data_type_id"].ToString().ToLower())
                    {
                        return true;
                    }
                }
                else
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 指定されたキーの座標設定を取得
        /// </summary>
        /// <param name="key">キー</param>
        /// <returns>指定されたキーのGraphAxisState</returns>
        public GraphAxisState GetAxisState(string key)
        {
            // Returns the first entry whose DatatypeId equals key exactly, with case counted.
            foreach (GraphAxisState s in this.axisStateList)
            {
                if (s.DatatypeId == key)
                {
                    return s;
                }
            }
            // When none matches, a fresh default entry is returned without being added, so changes
            // made to it are lost.
            return new GraphAxisState();
        }

        /// <summary>
        /// 座標設定をデフォルト値に初期化
        /// </summary>
        public void InitAxisState()
        {
            // Leaves exactly two default entries, both with No 0 and empty strings.
            this.axisStateList.Clear();
            this.axisStateList.Add(new GraphAxisState());
            this.axisStateList.Add(new GraphAxisState());
        }

        /// <summary>
        /// List<GraphAxisState>を複製
        /// </summary>
        /// <param name="axisStateList">コピー元のList<GraphAxisState></param>
        private List<GraphAxisState> CopyAxisStateListFrom(List<GraphAxisState> axisStateList)
        {
            // Each entry is copied field by field through GraphAxisState.CopyFrom, keeping the
            // list order.
            List<GraphAxisState> asl = new List<GraphAxisState>(axisStateList.Count);
            foreach (GraphAxisState gas in axisStateList)
            {
                GraphAxisState newgas = new GraphAxisState();
                newgas.CopyFrom(gas);
                asl.Add(newgas);
            }
            return asl;
        }


        #region enum

        // DateRange
        // 表示期間
        public enum DateRange
        {
            Date30,
            Date60
        };

        // 表示状態
        public enum Pattern
        {
            Sum,
            Stack,
            Comp
        };

        // 表示範囲
        public enum Range
        {
            /// <summary>
            /// SetState(start, end) chooses only among Hour, Date, Month and Year.
            /// </summary>
            Minute,
            Hour,
            Date,
            Month,
            Year
        };
        #endregion

    }

    /// <summary>
    /// Settings for one axis, stored as strings and mapped to XML elements. IsEnergy, IsLog and
    /// IsSummary compare those strings to constants and, being read-only, are not serialized.
    /// GraphStats.Calc reads IsSummary, IsEnergy and DecimalPoint from this class.
    /// </summary>
    [XmlRoot("graphaxisstate")]
    public class GraphAxisState
    {
        private int no = 0;
        private String datatype_id = "";
        private String datatype_label = "";
        private String energy_flag = "";
        private String channel_column = "";
        private String unit = "";
        private String log_flag = "";
        private String summary_type = "";
        private int decimal_point = 0;

        /// <summary>
        /// 軸番号を取得・設定
        /// </summary>
        [XmlElement("no")]
        public int No
        {
            get { return this.no; }
            set { this.no = value; }
        }

        /// <summary>
        /// データ型IDを取得・設定
        /// </summary>
        [XmlElement("datatype_id")]
        public String DatatypeId
        {
            get { return this.datatype_id; }
            set { this.datatype_id = value; }
        }

        /// <summary>
        /// データ型ラベルを取得・設定
        /// </summary>
        [XmlElement("datatype_label")]
        public String DatatypeLabel
        {
            get { return this.datatype_label; }
            set { this.datatype_label = value; }
        }

        /// <summary>
        /// エネルギーフラグを取得・設定
        /// </summary>
        [XmlElement("energy_flag")]
        public String EnergyFlag
        {
            get { return this.energy_flag; }
            set { this.energy_flag = value; }
        }

        /// <summary>
        /// エネルギーかどうかを取得
        /// </summary>
        public bool IsEnergy
        {
            // True only for an exact, case-sensitive match with Constants.ENERGY_FLG_ON.
            get { return this.energy_flag == Constants.ENERGY_FLG_ON; }
        }

        /// <summary>
        /// チャンネルカラムを取得・設定
        /// </summary>
        [XmlElement("channel_column")]
        public String ChannelColumn
        {
            get { return this.channel_column; }
            set { this.channel_column = value; }
        }

        /// <summary>
        /// 単位を取得・設定
        /// </summary>
        [XmlElement("unit")]
        public String Unit
        {
            get { return this.unit; }
            set { this.unit = value; }
        }

        /// <summary>
        /// ログフラグを取得・設定
        /// </summary>
        [XmlElement("log_flag")]
        public String LogFlag
        {
            get { return this.log_flag; }
            set { this.log_flag = value; }
        }

        /// <summary>
        /// ログ表示対象フラグを取得
        /// </summary>
        public bool IsLog
        {
            get { return this.log_flag == Constants.LOG_FLG_ON; }
        }

        /// <summary>
        /// サマリータイプを取得・設定 
        /// </summary>
        [XmlElement("summary_type")]
        public String SummaryType
        {
            get { return this.summary_type; }
            set { this.summary_type = value; }
        }

        /// <summary>
        /// 積算か
        /// </summary>
        public bool IsSummary
        {
            // When true, GraphStats.Calc averages DataList directly; when false, it uses the
            // weighted SumList/CountList average.
            get { return this.summary_type == Constants.SUMMARY_INTEGRAL; }
        }

        /// <summary>
        /// 小数点以下表示桁数を取得・設定
        /// </summary>
        [XmlElement("decimal_point")]
        public int DecimalPoint
        {
            get { return this.decimal_point; }
            set { this.decimal_point = value; }
        }

        /// <summary>
        /// DtDatatypeの行からデータ型、カラム、単位、ログフラグのプロパティを設定する。
        /// </summary>
        /// <param name="r">DtDatatypeの行</param>
        public void SetDataFromDatatypeRow(DataRow r)
        {
            // Reads columns by name, so the row must carry all seven. No and SummaryType are not
            // touched and keep their current values.
            this.DatatypeId = r["data_type_id"].ToString();						//データ型ID
            this.EnergyFlag = r["energy_flag"].ToString();						//エネルギーフラグ
            this.ChannelColumn = r["channel_column"].ToString();					//チャンネルカラム
            this.Unit = r["unit"].ToString();							//単位
            this.LogFlag = r["logarithmic_flag"].ToString();						//ログフラグ
            this.DatatypeLabel = r["data_type_label"].ToString();					//ラベル
            // int.Parse throws FormatException when the text is not an integer, after the six
            // properties above have already been assigned.
            this.DecimalPoint = int.Parse(r["decimal_point"].ToString()); 				//小数点以下表示桁数
        }

        /// <summary>
        /// 指定されたGraphAxisStateの設定をこのインスタンスへコピー
        /// </summary>
        /// <param name="axisState">コピー元のGraphAxisState</param>
        public void CopyFrom(GraphAxisState axisState)
        {
            // Copies all nine stored fields, so the derived flags match the source as well.
            this.No = axisState.No;
            this.DatatypeId = axisState.DatatypeId;
            this.EnergyFlag = axisState.EnergyFlag;
            this.ChannelColumn = axisState.ChannelColumn;
            this.Unit = axisState.Unit;
            this.LogFlag = axisState.LogFlag;
            this.DatatypeLabel = axisState.DatatypeLabel;
            this.DecimalPoint = axisState.DecimalPoint;
            this.SummaryType = axisState.SummaryType;
        }
    }
}
