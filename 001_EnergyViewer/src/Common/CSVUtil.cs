/*
 * Exports the graph's channel data to CSV files in three shapes: one graph, two graphs side by
 * side for comparison, and an hour-by-hour DrEco file with sum, average, maximum and minimum
 * columns for every channel. The constructor turns each GraphParam's channel table into a copy
 * with units and display order added, plus a copy cut down to checked channels. Later calls read
 * those tables and the GraphDB tables chosen by the current range. Header builders and data
 * builders walk the same channel tables in the same order, so header labels line up with data
 * columns. FileName must be set before either save method writes through WriteFile and
 * GetValueForCSV in the encoding chosen by settings.
 */
using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Text;
using EnergyViewer.Properties;

namespace EnergyViewer.Common
{
    /// <summary>
    /// グラフデータをCSVへ出力するクラスです。
    /// </summary>
    class CSVUtil
    {
        /// <summary>
        /// CSV出力タイプを列挙します。
        /// </summary>
        private enum CsvType
        {
            /// <summary>
            /// MAIN is the single-graph export; the two-argument constructor switches to COMP when
            /// a second GraphParam is supplied, and GetCompDataTable stores these names as text in
            /// its type column.
            /// </summary>
            MAIN = 1,
            COMP = 2
        }

        #region 定数

        /// <summary>
        /// Positions in the two-element array returned by GetKey: the full timestamp text sits at
        /// IDX_KEY, and the part used to pair rows across two graphs sits at IDX_COMP_KEY.
        /// </summary>
        private const int IDX_KEY = 0;
        private const int IDX_COMP_KEY = 1;
        private const int IDX_SORT = 2;
        #endregion

        #region フィールド
        /// <summary>
        /// CSV出力タイプを取得、設定します。
        /// </summary>
        private CsvType _csvType = CsvType.MAIN;
        /// <summary>
        /// ファイル名
        /// </summary>
        private string _fileName = string.Empty;

        /// <summary>
        /// 比較元のグラフ操作パラメータ
        /// </summary>
        private GraphParam _mainGraphParam;
        /// <summary>
        /// 比較元のフィルタをかける前のグラフデータテーブルです。
        /// </summary>
        private DataTable _mainAllDt;
        /// <summary>
        /// 比較元のフィルタをかけたグラフデータテーブルです。
        /// </summary>
        private DataTable _mainChkDt;
        /// <summary>
        /// 比較先のグラフ操作パラメータ
        /// </summary>
        private GraphParam _compGraphParam;
        /// <summary>
        /// 比較先のフィルタをかけたグラフデータテーブルです。
        /// </summary>
        private DataTable _compChkDt;

        private int _progressMaximumValue;
        #endregion

        #region プロパティ

        /// <summary>
        /// Target path for both save methods; WriteFile and WriteDrEcoM2MData open it directly and
        /// SaveDrEcoM2MFile deletes it on cancellation, so it must be set before saving.
        /// </summary>
        public string FileName
        {
            get { return _fileName; }
            set { _fileName = value; }
        }

        /// <summary>
        /// プログレスバー用のパーセンテージ計算用の値を取得します。
        /// </summary>
        public int ProgressMaximumValue
        {
            get {
                // Counts the day rows of DtTablesALL, which matches the one
                // progressWatcher.Progress call WriteDrEcoM2MData makes per day row, so a caller
                // can turn progress calls into a percentage.
                _progressMaximumValue = _mainGraphParam.GraphDB.DtTablesALL.Rows.Count;
                return _progressMaximumValue; 
            }
        }
        #endregion

        #region コンストラクタ
        /// <summary>
        /// クラスの新しいインスタンスを初期化します。
        /// </summary>
        /// <param name="mainGraphParam">比較元のグラフ操作パラメータ</param>
        public CSVUtil(GraphParam mainGraphParam)
            : this(mainGraphParam, null)
        {
        }
        /// <summary>
        /// クラスの新しいインスタンスを初期化します。
        /// </summary>
        /// <param name="mainGraphParam">比較元のグラフ操作パラメータ</param>
        /// <param name="compGraphParam">比較先のグラフ操作パラメータ</param>
        public CSVUtil(GraphParam mainGraphParam, GraphParam compGraphParam)
        {
            _mainGraphParam = mainGraphParam;

            // Joins unit and view_order from the data type table onto a copy of the channel table,
            // then orders every channel by view_order and location; this full list, checked or
            // not, feeds the DrEco header and data.
            DataTable dtChannel = GetDtChannelDataType(_mainGraphParam.GraphState.DtChannel, _mainGraphParam.GraphDB.DtDatatype);
            // 表示順を設定したdtchannel
            DataView dataview = new DataView(dtChannel, string.Empty, "view_order, epc_place_id, place_id, channel_type", DataViewRowState.CurrentRows);
            _mainAllDt = dataview.ToTable();

            string sort = string.Empty;
            // The sort follows the two axes: when the first axis's DatatypeId compares greater
            // than the second's, data types are listed descending, so the first axis's channels
            // still come first. The same sort is reused for the comparison graph.
            if (_mainGraphParam.GraphState.AxisStateList[0].DatatypeId.CompareTo(_mainGraphParam.GraphState.AxisStateList[1].DatatypeId) > 0)
            {
                sort = "data_type_id desc ,epc_place_id, place_id, channel_type";
            }
            else
            {
                sort = "data_type_id ,epc_place_id, place_id, channel_type";
            }

            // Only channels whose check column holds the text true are shown; their epc_place_id,
            // place_id and channel_type triples become an OR filter over the full list.
            DataView selectDataview = new DataView(_mainGraphParam.GraphState.DtChannel, "check = 'true'", string.Empty, DataViewRowState.CurrentRows);
            string filter = GetDispRowFilter(selectDataview.ToTable());

            // With no checked channels the filter is empty and GetFilterdData returns an empty
            // copy, so _mainChkDt ends with the same columns and no rows rather than every
            // channel.
            dataview = GetFilterdData(_mainAllDt, filter, sort);
            _mainChkDt = dataview.ToTable();

            // A second GraphParam switches the export to comparison mode; its checked channels are
            // filtered the same way and ordered with the main graph's sort, and no full channel
            // list is kept for it.
            if (compGraphParam != null)
            {
                _csvType = CsvType.COMP;
                _compGraphParam = compGraphParam;

                DataTable dtCompChannel = GetDtChannelDataType(_compGraphParam.GraphState.DtChannel, _compGraphParam.GraphDB.DtDatatype);

                DataView compSelectDataview = new DataView(_compGraphParam.GraphState.DtChannel, "check = 'true'", string.Empty, DataViewRowState.CurrentRows);
                string compFilter = GetDispRowFilter(compSelectDataview.ToTable());

                compSelectDataview = GetFilterdData(dtCompChannel, compFilter, sort);
                // _compChkDt is cut from the comparison graph's channel table with unit and
                // view_order joined, but not pre-sorted by view_order as the main full list is.
                _compChkDt = compSelectDataview.ToTable();
            }
        }
        #endregion

        #region パブリックメソッド
        /// <summary>
        /// デフォルトのCSVファイル名を取得します。
        /// </summary>
        /// <returns></returns>
        public string GetDefaultCSVFileName()
        {
            string strDate = string.Empty;
            string strFormat = string.Empty;

            DataTable chkDt = null;
            GraphParam graphParam = null;

            // In comparison mode the file is named after the comparison graph's channels and date,
            // not the main graph's.
            if (_csvType == CsvType.MAIN)
            {
                chkDt = _mainChkDt;
                graphParam = _mainGraphParam;
            }
            else
            {
                chkDt = _compChkDt;
                graphParam = _compGraphParam;
            }
            //enm計測結果番号
            string epcPlaceId = GetEpcPlaceId(chkDt);
            // Each id gets a trailing hyphen only when all shown channels share it; ids E1 and P2
            // with the Month range give E1-P2- followed by the year and month digits and .csv,
            // while mixed ids drop that part entirely.
            if (!string.IsNullOrEmpty(epcPlaceId))
            {
                epcPlaceId = string.Format("{0}-", epcPlaceId);
            }
            //NeoMark設置場所ID 
            string placeId = GetPlaceId(chkDt);
            if (!string.IsNullOrEmpty(placeId))
            {
                placeId = string.Format("{0}-", placeId);
            }
            //日時
            switch (graphParam.GraphState.RangeState)
            {
                // Coarser ranges use shorter date formats, so the name carries the graph's
                // displayed date only to the precision of the range.
                case GraphState.Range.Minute:
                    strFormat = "yyyyMMddHHmm";
                    break;
                case GraphState.Range.Hour:
                    strFormat = "yyyyMMddHH";
                    break;
                case GraphState.Range.Date:
                    strFormat = "yyyyMMdd";
                    break;
                case GraphState.Range.Month:
                    strFormat = "yyyyMM";
                    break;
                case GraphState.Range.Year:
                    strFormat = "yyyy";
                    break;
            }

            // If RangeState matches none of the cases the format stays empty and DateTime.ToString
            // falls back to its general format.
            strDate = graphParam.GraphState.DateState.ToString(strFormat);

            return string.Format("{0}{1}{2}.csv", epcPlaceId, placeId, strDate);
        }

        /// <summary>
        /// DrEco認証キー登録用のデフォルトのCSVファイル名を取得します。
        /// </summary>
        /// <param name="dbpath">データベースのパス</param>
        /// <returns>ファイル名</returns>
        public string GetDefaultDrEcoFileName(string dbpath)
        {
            // A null or empty database path yields an empty name rather than an exception.
            if (string.IsNullOrEmpty(dbpath))
            {
                return string.Empty;
            }
            // Swaps the extension and drops the folder, so data/site.db becomes site.csv.
            string name = System.IO.Path.ChangeExtension(dbpath, "csv");
            return Path.GetFileName(name);
        }
        
        /// <summary>
        /// CSVファイルを保存します。
        /// </summary>
        public void SaveCSVFile()
        {
            DataTable dt = null;
            ArrayList header = null;

            // The header is always written; data rows are added only while the graph reports no
            // errors, so a graph with errors yields a header-only file. Comparison mode needs both
            // graphs error-free.
            if (_csvType == CsvType.MAIN)
            {
                header = GetMainHeader();
                if (_mainGraphParam.ErrCounter == 0)
                {
                    dt = GetMainDataTable();
                }
            }
            else
            {
                header = GetCompHeader();
                if (_mainGraphParam.ErrCounter == 0 && _compGraphParam.ErrCounter == 0)
                {
                    dt = GetCompDataTable();
                }
            }
            WriteFile(header, dt);
        }

        /// <summary>
        /// DrEco認証キー登録用のCSVファイルを保存します。
        /// </summary>
        /// <param name="progressWatcher">処理の中止確認用のクラス</param>
        public void SaveDrEcoM2MFile(ProgressWatcher progressWatcher)
        {
            ArrayList header = null;

            // WriteFile creates or overwrites the file with only the header; WriteDrEcoM2MData
            // then reopens it in append mode, so this order is required.
            header = GetDrEcoM2MHeader();
            WriteFile(header, null);
            if (_mainGraphParam.ErrCounter == 0)
            {
                WriteDrEcoM2MData(progressWatcher);
            }
            // WriteDrEcoM2MData disposes its writer in its finally block before returning, so the
            // partial file is already closed when it is deleted here.
            if (progressWatcher.IsCanceled)
            {
                File.Delete(_fileName);
            }
        }
        #endregion

        #region プライベートメソッド
        /// <summary>
        /// 表示中のエコモニの計測結果番号が単一の値であれば、取得します。
        /// </summary>
        /// <param name="chkDt"></param>
        /// <returns>エコモニの設置場所</returns>
        private string GetEpcPlaceId(DataTable chkDt)
        {
            // Takes the first non-empty value and keeps it only if every later row matches; an
            // empty table or any differing row gives an empty string, which drops the id from the
            // file name.
            string strEpcPlaceId = string.Empty;
            foreach (DataRow dr in chkDt.Rows)
            {
                if (string.IsNullOrEmpty(strEpcPlaceId))
                {
                    strEpcPlaceId = dr["epc_place_id"].ToString();
                }

                if(strEpcPlaceId != dr["epc_place_id"].ToString())
                {
                    strEpcPlaceId = string.Empty;
                    break;
                }
            }
            return strEpcPlaceId;
        }

        /// <summary>
        /// 表示中のNeoMarkの設置場所IDが単一の値であれば、取得します。
        /// </summary>
        /// <param name="chkDt"></param>
        /// <returns>NeoMarkの設置場所ID</returns>
        private string GetPlaceId(DataTable chkDt)
        {
            // Same single-value rule as GetEpcPlaceId, applied to place_id; rows E1/P2 and E1/P3
            // give an empty place here while GetEpcPlaceId still returns E1.
            string strPlaceId = string.Empty;
            foreach (DataRow dr in chkDt.Rows)
            {
                if (string.IsNullOrEmpty(strPlaceId))
                {
                    strPlaceId = dr["place_id"].ToString();
                }

                if (strPlaceId != dr["place_id"].ToString())
                {
                    strPlaceId = string.Empty;
                    break;
                }
            }
            return strPlaceId;
        }

        /// <summary>
        /// フィルタをかけたデータテーブルを取得します。
        /// </summary>
        /// <param name="fromDt">フィルタ前のデータテーブル</param>
        /// <param name="rowFilter">フィルタ</param>
        /// <param name="sort">ソート順</param>
        /// <returns></returns>
        private DataView GetFilterdData(DataTable fromDt, string rowFilter, string sort)
        {
            // An empty filter would let a DataView show every row, so a column-only clone is
            // returned instead; with no checked channels the export gets the source's columns and
            // no rows.
            if (string.IsNullOrEmpty(rowFilter))
            {
                return fromDt.Clone().DefaultView;
            }
            DataView d = new DataView(fromDt, rowFilter, sort, DataViewRowState.CurrentRows);
            return d;
        }

        /// <summary>
        /// 表示中の列のフィルタを取得します。
        /// </summary>
        /// <param name="dt">データ</param>
        /// <returns></returns>
        private string GetDispRowFilter(DataTable dt)
        {
            // Builds one parenthesised AND group per row joined by OR, such as (epc_place_id =
            // 'E1' AND place_id = 'P2' AND channel_type = '1') OR (...); an empty table gives an
            // empty string, which GetFilterdData treats as nothing selected.
            var filter = new StringBuilder();
            foreach (DataRow dr in dt.Rows)
            {
                if (filter.Length > 0)
                {
                    filter.Append(" OR ");
                }
                filter.Append("(");
                filter.Append(string.Format("epc_place_id = '{0}'", dr["epc_place_id"]));
                filter.Append(" AND ");
                filter.Append(string.Format("place_id = '{0}'", dr["place_id"]));
                filter.Append(" AND ");
                filter.Append(string.Format("channel_type = '{0}'", dr["channel_type"]));
                filter.Append(")");
            }
            return filter.ToString();
        }

        /// <summary>
        /// dtChannelにdtDataTypeの単位の列を加えたデータテーブルを取得します。
        /// </summary>
        /// <param name="dtChannel">dtChannel</param>
        /// <param name="dtDataType">dtDatatype</param>
        /// <returns></returns>
        private DataTable GetDtChannelDataType(DataTable dtChannel, DataTable dtDataType)
        {
            // Merging into a new table copies the channel rows and schema, so adding unit and
            // view_order leaves the caller's channel table unchanged.
            DataTable dt = new DataTable();
            dt.Merge(dtChannel);
            dt.Columns.Add("unit");
            DataColumn dc = new DataColumn("view_order");
            // view_order is Int32 so the view_order sort in the constructor orders numerically, 2
            // before 10, instead of as text.
            dc.DataType = Type.GetType("System.Int32");
            dt.Columns.Add(dc);

            DataRow[] rows;
            // Each data type row stamps its unit and view_order onto every channel with the same
            // data_type_id; channels with no matching type keep empty values, which GetHeader
            // writes as [未設定] or -.
            foreach(DataRow dr in dtDataType.Rows)
            {
                rows = dt.Select(string.Format("data_type_id = '{0}'", dr["data_type_id"]));
                foreach(DataRow inDr in rows)
                {
                    inDr["unit"] = dr["unit"];
                    inDr["view_order"] = dr["view_order"];
                }
            }
            return dt;
        }

        /// <summary>
        /// 比較元のCSVのヘッダを編集して取得します。
        /// </summary>
        /// <returns></returns>
        private ArrayList GetMainHeader()
        {
            // Uses only checked channels, in the same order GetMainDataTable builds its value
            // columns.
            return GetHeader(_mainChkDt, false);
        }

        /// <summary>
        /// DrEco認証キー登録用のCSVのヘッダを編集して取得します。
        /// </summary>
        /// <returns></returns>
        private ArrayList GetDrEcoM2MHeader()
        {
            // Uses every channel, checked or not, matching the columns WriteDrEcoM2MData builds
            // from _mainAllDt.
            return GetHeader(_mainAllDt, true);
        }

        /// <summary>
        /// 比較先のCSVのヘッダを編集して取得します。
        /// </summary>
        /// <returns></returns>
        private ArrayList GetCompHeader()
        {
            ArrayList header = new ArrayList();
            ArrayList mainHeader = new ArrayList();
            ArrayList compHeader = new ArrayList();

            mainHeader = GetMainHeader();
            compHeader = GetHeader(_compChkDt, false);

            // Each GetHeader call starts with its own DATE, TIME and MSEC, so the joined list
            // mirrors GetCompDataTable's columns: main timestamp, main channels, comparison
            // timestamp, comparison channels.
            header.AddRange(mainHeader);
            header.AddRange(compHeader);

            return header;
        }
        
        /// <summary>
        /// CSVのヘッダを編集して取得します。
        /// </summary>
        /// <param name="dt">ヘッダのdatatable</param>
        /// <param name="isDrEco">DrEcoのCSVかどうか</param>
        /// <returns></returns>
        private ArrayList GetHeader(DataTable dt, bool isDrEco)
        {
            ArrayList ar = new ArrayList();
            string userLabel = string.Empty;
            string unit = string.Empty;
            string epcHeadId = string.Empty;
            string placeId = string.Empty;
            string channelId = string.Empty;
            string channelType = string.Empty;

            // The DrEco layout leads with a HEAD column and drops MSEC; WriteDrEcoM2MData fills
            // the matching head column with DATA on every row.
            if (isDrEco)
            {
                ar.Add("HEAD");
            }
            ar.Add("DATE");
            ar.Add("TIME");
            if (!isDrEco)
            {
                ar.Add("MSEC");
            }

            foreach (DataRow dr in dt.Rows)
            {
                userLabel = dr["channel_user_label"].ToString();
                // A missing unit is written as [未設定] in DrEco files and as - in the graph exports.
                if (string.IsNullOrEmpty(dr["unit"].ToString()))
                {
                    if (isDrEco)
                    {
                        unit = "[未設定]";
                    }
                    else
                    {
                        unit = "-";
                    }
                }
                else
                {
                    unit = dr["unit"].ToString();
                }
                epcHeadId = dr["epc_place_id"].ToString();
                // A place_id of - means no second location, so the label carries only the epc id.
                if (dr["place_id"].ToString() == "-")
                {
                    placeId = string.Empty;
                }
                else
                {
                    placeId = string.Format("_{0}", dr["place_id"].ToString());
                }
                channelId = dr["channel_id"].ToString();

                // Integral channels get four labels (PI, AVE, MAX, MIN) and others three, in the
                // order WriteDrEcoM2MData adds its _sum, _ave, _max and _min columns. Label Power,
                // unit kW, ids E1 and P2 and channel id 3 give Power(kW)(E1_P2 AVE3) in double
                // quotes.
                if (isDrEco)
                {
                    if (dr["summary_type"].ToString() == Constants.SUMMARY_INTEGRAL)
                    {
                        ar.Add(string.Format("\"{0}({1})({2}{3} {4}{5})\"", userLabel, unit, epcHeadId, placeId, "PI", channelId));
                    }
                    ar.Add(string.Format("\"{0}({1})({2}{3} {4}{5})\"", userLabel, unit, epcHeadId, placeId, "AVE", channelId));
                    ar.Add(string.Format("\"{0}({1})({2}{3} {4}{5})\"", userLabel, unit, epcHeadId, placeId, "MAX", channelId));
                    ar.Add(string.Format("\"{0}({1})({2}{3} {4}{5})\"", userLabel, unit, epcHeadId, placeId, "MIN", channelId));
                }
                else
                {
                    bool isData1Min = false;
                    // Minute data is labelled AI whatever its column; the range is read from the
                    // graph of the current export mode, so in comparison mode both halves of the
                    // header use the comparison graph's range.
                    if (_csvType == CsvType.MAIN)
                    {
                        if (_mainGraphParam.GraphState.RangeState == GraphState.Range.Minute)
                        {
                            isData1Min = true;
                        }
                    }
                    else
                    {
                        if (_compGraphParam.GraphState.RangeState == GraphState.Range.Minute)
                        {
                            isData1Min = true;
                        }
                    }

                    string dataType = string.Empty;
                    if (isData1Min)
                    {
                        dataType = "AI";
                    }
                    else if (dr["channel_column"].ToString() == Constants.SUMMARY_COL)
                    {
                        dataType = "PI";
                    }
                    else
                    {
                        dataType = dr["channel_column"].ToString().ToUpper();
                    }
                    ar.Add(string.Format("\"{0}({1})({2}{3} {4}{5})\"", userLabel, unit, epcHeadId, placeId, dataType, channelId));
                }
            }
            return ar;
        }

        /// <summary>
        /// 比較元のグラフデータを計算して取得します。
        /// </summary>
        /// <returns></returns>
        private DataTable GetMainDataTable()
        {
            DataTable ret = new DataTable();
            DataRow newRow = null;
            string channelName = string.Empty;
            string mainKey = string.Empty;
            string comparison = string.Empty;

            // All columns hold strings; each checked channel's column is named
            // epc_place_channelType, so these three ids must be unique together or Columns.Add
            // throws a duplicate name error.
            ret.Columns.Add("date");
            ret.Columns.Add("time");
            ret.Columns.Add("msec");
            foreach(DataRow dr in _mainChkDt.Rows)
            {
                channelName = string.Format("{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                ret.Columns.Add(channelName);
            }
            // The range picks both the source table and a time-first sort, which keeps every
            // channel of one timestamp next to each other for the folding below.
            ArrayList ar = GetTargetDataTableAndSortKey();
            string sort = ar[0] as string;
            DataTable dt = ar[1] as DataTable;
            DataRow chRow;

            string filter = GetDispRowFilter(_mainChkDt);
            DataView d = GetFilterdData(dt, filter, sort);

            // Rows sharing a timestamp key fold into one output row: a new row starts only when
            // the key changes, so a timestamp with three checked channels gives one line with
            // three values.
            foreach(DataRow dr in d.ToTable().Rows)
            {
                mainKey = GetMainKey(dr);

                if (comparison != mainKey)
                {
                    newRow = ret.NewRow();
                    // The key built by GetKey in yyyy/MM/dd HH:mm:ss.fff layout is parsed back and
                    // split into the date, time and millisecond columns.
                    newRow["date"] = string.Format("{0:yyyy/MM/dd}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));
                    newRow["time"] = string.Format("{0:HH:mm:ss}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));
                    newRow["msec"] = string.Format("{0:fff}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));

                    ret.Rows.Add(newRow);
                }

                // The channel row supplies summary_type, channel_column, exchange_rate and
                // decimal_point for this data row.
                chRow = GetChannelRow(dr, _mainChkDt);
                channelName = string.Format("{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                // Non-integral channels whose display column is the summary column get a literal
                // 0; every other channel reads its display column, named by the channel row, and
                // is scaled and rounded by CalculateValue.
                if (chRow["summary_type"].ToString() != Constants.SUMMARY_INTEGRAL && chRow["channel_column"].ToString() == Constants.SUMMARY_COL)
                {
                    newRow[channelName] = "0";
                }
                else
                {
                    newRow[channelName] = CalculateValue(dr[chRow["channel_column"].ToString()], chRow);
                }
                comparison = mainKey;
            }
            return ret;
        }

        /// <summary>
        /// DrEco認証キー登録用のCSVにWRITEするグラフデータを計算して取得します。
        /// </summary>
        /// <param name="progressWatcher">処理の中止確認用のクラス</param>
        private void WriteDrEcoM2MData(ProgressWatcher progressWatcher)
        {
            DataTable dt = new DataTable();
            DataRow newRow = null;
            string channelName = string.Empty;
            string mainKey = string.Empty;
            string comparison = string.Empty;

            // Dates are compared as yyyy/MM/dd text against each day row, so only the first and
            // last days are trimmed to the start and end hours.
            string fromDate = XDBFileUtil.DateTimeToFormatDateTimeString(_mainGraphParam.StartDataDate, "yyyy/MM/dd");
            string toDate = XDBFileUtil.DateTimeToFormatDateTimeString(_mainGraphParam.EndDataDate, "yyyy/MM/dd");
            string targetDate = string.Empty;
            int fromHour = 0;
            int toHour = 0;

            // Columns follow GetDrEcoM2MHeader: head, date, time, then _sum only for integral
            // channels and _ave, _max, _min for every channel in _mainAllDt.
            dt.Columns.Add("head");
            dt.Columns.Add("date");
            dt.Columns.Add("time");
            foreach (DataRow dr in _mainAllDt.Rows)
            {
                channelName = string.Format("{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                if (dr["summary_type"].ToString() == Constants.SUMMARY_INTEGRAL)
                {
                    dt.Columns.Add(string.Format("{0}_sum", channelName));
                }
                dt.Columns.Add(string.Format("{0}_ave", channelName));
                dt.Columns.Add(string.Format("{0}_max", channelName));
                dt.Columns.Add(string.Format("{0}_min", channelName));
            }
            StreamWriter sw = null;
            DataRow chRow;

            var csvStr = new StringBuilder();
            try
            {
                // Opened in append mode so the header written by SaveDrEcoM2MFile stays at the top
                // of the file.
                sw = new StreamWriter(_fileName, true, GetEncoding());
                foreach (DataRow dr in _mainGraphParam.GraphDB.DtTablesALL.Rows)
                {
                    // Month and day are zero-padded to match fromDate and toDate. A start hour of
                    // 9 reads hours 9 to 23 on the first day, middle days read 0 to 23, an end
                    // hour of 17 reads 0 to 17 on the last day, and a single day reads 9 to 17.
                    targetDate = string.Format("{0}/{1:00}/{2:00}", dr["year"], dr["month"], dr["date"]);
                    if (targetDate == fromDate)
                    {
                        fromHour = _mainGraphParam.StartDataDate.Hour;
                    }
                    else
                    {
                        fromHour = 0;
                    }
                    if (targetDate == toDate)
                    {
                        toHour = _mainGraphParam.EndDataDate.Hour;
                    }
                    else
                    {
                        toHour = 23;
                    }

                    // フィルタをかける時間で分ける
                    for (int hour = fromHour; hour <= toHour; hour++)
                    {
                        // マルチスレッドの処理を無理やり止めている
                        if (progressWatcher.IsCanceled)
                        {
                            // Returning from inside the try still runs the finally block, which
                            // closes the writer and reloads the displayed date.
                            return;
                        }

                        // The table and text buffer are emptied each hour, so memory holds at most
                        // one hour of rows.
                        dt.Rows.Clear();
                        csvStr.Length = 0;
                        // GetCsvData loads one hour into DtHourly; when it returns false the hour
                        // is skipped and nothing is written for it.
                        if (_mainGraphParam.GraphDB.GetCsvData(dr["year"].ToString(), dr["month"].ToString(), dr["date"].ToString(), hour.ToString("00"), GraphState.Range.Hour, GraphState.DateRange.Date60))
                        {
                            mainKey = string.Empty;
                            comparison = string.Empty;
                            foreach (DataRow inDr in _mainGraphParam.GraphDB.DtHourly.Rows)
                            {
                                // マルチスレッドの処理を無理やり止めている
                                if (progressWatcher.IsCanceled)
                                {
                                    return;
                                }

                                // Consecutive rows with the same year-to-minute key share one
                                // output row; rows are taken in DtHourly's order, which this loop
                                // does not sort.
                                mainKey = GetDrEcoM2MKey(inDr);
                                if (comparison != mainKey)
                                {
                                    newRow = dt.NewRow();
                                    newRow["head"] = "DATA";
                                    newRow["date"] = XDBFileUtil.StringToFormatDateTimeString(mainKey, "yyyy/MM/dd");
                                    // The key's seconds are fixed at 00, so time values land on
                                    // whole minutes.
                                    newRow["time"] = XDBFileUtil.StringToFormatDateTimeString(mainKey, "HH:mm:ss");
                                    dt.Rows.Add(newRow);
                                }

                                // _mainAllDt holds every channel, so each data row for a listed
                                // channel finds its settings; a row with no matching channel makes
                                // GetChannelRow throw.
                                chRow = GetChannelRow(inDr, _mainAllDt);
                                channelName = string.Format("{0}_{1}_{2}", inDr["epc_place_id"], inDr["place_id"], inDr["channel_type"]);
                                if (chRow["summary_type"].ToString() == Constants.SUMMARY_INTEGRAL)
                                {
                                    newRow[string.Format("{0}_sum", channelName)] = CalculateValue(inDr["sum"], chRow);
                                }
                                newRow[string.Format("{0}_ave", channelName)] = CalculateValue(inDr["ave"], chRow);
                                newRow[string.Format("{0}_max", channelName)] = CalculateValue(inDr["max"], chRow);
                                newRow[string.Format("{0}_min", channelName)] = CalculateValue(inDr["min"], chRow);

                                comparison = mainKey;
                            }
                            // ItemArray follows the column order built above, which in turn
                            // matches the header, so values land under their labels.
                            foreach (DataRow drT in dt.Rows)
                            {
                                for (int i = 0; i < drT.ItemArray.Length; i++)
                                {
                                    csvStr.Append(GetValueForCSV(i, drT.ItemArray[i].ToString()));
                                }
                                csvStr.Append(Environment.NewLine);
                            }
                            // Each hour's text goes to the file right after it is built, so a
                            // cancel leaves earlier hours on disk until SaveDrEcoM2MFile deletes
                            // the file.
                            sw.Write(csvStr.ToString());
                        }
                    }
                    // プログレスバーの処理を行う
                    progressWatcher.Progress();
                }
            }
            finally
            {
                // Disposing here also flushes what was written before a cancel or an exception.
                if (sw != null)
                {
                    sw.Dispose();
                }
                // GetCsvData read each hour into the view's tables, so the view's date is read again.
                _mainGraphParam.GraphDB.GetGraphData(_mainGraphParam.GraphState.DateState);
            }
        }

        /// <summary>
        /// 2つのグラフデータを計算して取得します。
        /// </summary>
        /// <returns></returns>
        private DataTable GetCompDataTable()
        {
            DataTable ret = new DataTable();
            DataTable tmpDt = new DataTable();
            DataRow newRow = null;
            string channelName = string.Empty;
            string mainKey = string.Empty;
            string comparison = string.Empty;
            string compComparison = string.Empty;

            #region ヘッダ
            // The result holds the main timestamp and main channels followed by the comparison
            // timestamp and channels, matching GetCompHeader.
            ret.Columns.Add("main_date");
            ret.Columns.Add("main_time");
            ret.Columns.Add("main_msec");
            foreach (DataRow dr in _mainChkDt.Rows)
            {
                channelName = string.Format("main_{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                ret.Columns.Add(channelName);
            }
            ret.Columns.Add("comp_date");
            ret.Columns.Add("comp_time");
            ret.Columns.Add("comp_msec");
            foreach (DataRow dr in _compChkDt.Rows)
            {
                channelName = string.Format("comp_{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                ret.Columns.Add(channelName);
            }
            #endregion

            #region 一時データテーブル

            // tmpDt gathers rows from both graphs in one table; type says which graph, compkey is
            // the position within the period used to pair them, and key is the full timestamp.
            tmpDt.Columns.Add("type");
            tmpDt.Columns.Add("compkey");
            tmpDt.Columns.Add("key");

            foreach (DataRow dr in _mainChkDt.Rows)
            {
                channelName = string.Format("main_{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                tmpDt.Columns.Add(channelName);
            }
            foreach (DataRow dr in _compChkDt.Rows)
            {
                channelName = string.Format("comp_{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                tmpDt.Columns.Add(channelName);
            }

            #endregion

            // Both tables come from the same range, chosen by the comparison graph's state; compDt
            // is the comparison GraphDB's table for that range.
            ArrayList ar = GetTargetDataTableAndSortKey();
            string sort = ar[0] as string;
            DataTable mainDt = ar[1] as DataTable;
            DataTable compDt = ar[2] as DataTable;
            DataRow chRow;

            string filter = GetDispRowFilter(_mainChkDt);
            DataView d = GetFilterdData(mainDt, filter, sort);
            foreach (DataRow dr in d.ToTable().Rows)
            {
                // Main rows fold on compkey, so consecutive rows at the same position within the
                // period share one tmpDt row.
                string[] key = GetKey(dr, _mainGraphParam.GraphState);
                if (comparison != key[IDX_COMP_KEY])
                {
                    newRow = tmpDt.NewRow();
                    // The enum goes into a string column and is read back further down by
                    // comparing with CsvType.MAIN.ToString().
                    newRow["type"] = CsvType.MAIN;
                    newRow["compkey"] = key[IDX_COMP_KEY];
                    newRow["key"] = key[IDX_KEY];
                    tmpDt.Rows.Add(newRow);
                }
                chRow = GetChannelRow(dr, _mainChkDt);
                channelName = string.Format("main_{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                if (chRow["summary_type"].ToString() != Constants.SUMMARY_INTEGRAL && chRow["channel_column"].ToString() == Constants.SUMMARY_COL)
                {
                    newRow[channelName] = "0";
                }
                else
                {
                    newRow[channelName] = CalculateValue(dr[chRow["channel_column"].ToString()], chRow);
                }
                comparison = key[IDX_COMP_KEY];
            }

            filter = GetDispRowFilter(_compChkDt);
            d = GetFilterdData(compDt, filter, sort);
            foreach (DataRow dr in d.ToTable().Rows)
            {
                // Comparison rows are keyed with their own graph's state but the shared sort, and
                // use their own tracker so a main row is never extended with comparison values.
                string[] key = GetKey(dr, _compGraphParam.GraphState);
                if (compComparison != key[IDX_COMP_KEY])
                {
                    newRow = tmpDt.NewRow();
                    newRow["type"] = CsvType.COMP;
                    newRow["compkey"] = key[IDX_COMP_KEY];
                    newRow["key"] = key[IDX_KEY];
                    tmpDt.Rows.Add(newRow);
                }
                chRow = GetChannelRow(dr, _compChkDt);
                channelName = string.Format("comp_{0}_{1}_{2}", dr["epc_place_id"], dr["place_id"], dr["channel_type"]);
                if (chRow["summary_type"].ToString() != Constants.SUMMARY_INTEGRAL && chRow["channel_column"].ToString() == Constants.SUMMARY_COL)
                {
                    newRow[channelName] = "0";
                }
                else
                {
                    newRow[channelName] = CalculateValue(dr[chRow["channel_column"].ToString()], chRow);
                }
                compComparison = key[IDX_COMP_KEY];
            }

            // Sorting by compkey then type brings each position's main and comparison rows
            // together; type sorts as text, so COMP comes before MAIN. In the Hour range a main
            // row at 10:05 and a comparison row at 14:05 both have compkey 05 and fill one output
            // line.
            DataView dataview = new DataView(tmpDt, string.Empty, "compkey, type", DataViewRowState.CurrentRows);
            string targetKey = string.Empty;
            foreach (DataRow dr in dataview.ToTable().Rows)
            {
                // A new output row starts whenever compkey changes, so a position found in only
                // one graph leaves the other half of that line empty.
                if (targetKey != dr["compkey"].ToString())
                {
                    newRow = ret.NewRow();
                    ret.Rows.Add(newRow);
                }

                // The stored full timestamp fills the date, time and msec columns of whichever
                // half this tmpDt row belongs to.
                mainKey = dr["key"].ToString();
                if (dr["type"].ToString() == CsvType.MAIN.ToString())
                {
                    newRow["main_date"] = string.Format("{0:yyyy/MM/dd}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));
                    newRow["main_time"] = string.Format("{0:HH:mm:ss}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));
                    newRow["main_msec"] = string.Format("{0:fff}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));
                    /* tmpDt のヘッダが main_set comp_set 状態のため両者繰り返す */
                    foreach (DataRow mainChannelDr in _mainChkDt.Rows)
                    {
                        channelName = string.Format("main_{0}_{1}_{2}", mainChannelDr["epc_place_id"], mainChannelDr["place_id"], mainChannelDr["channel_type"]);
                        newRow[channelName] = dr[channelName];
                    }
                }
                else
                {
                    newRow["comp_date"] = string.Format("{0:yyyy/MM/dd}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));
                    newRow["comp_time"] = string.Format("{0:HH:mm:ss}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));
                    newRow["comp_msec"] = string.Format("{0:fff}", DateTime.ParseExact(mainKey, "yyyy/MM/dd HH:mm:ss.fff", null));
                    /* tmpDt のヘッダが main_set comp_set 状態のため両者繰り返す */
                    foreach (DataRow compChannelDr in _compChkDt.Rows)
                    {
                        channelName = string.Format("comp_{0}_{1}_{2}", compChannelDr["epc_place_id"], compChannelDr["place_id"], compChannelDr["channel_type"]);
                        newRow[channelName] = dr[channelName];
                    }
                }
                targetKey = dr["compkey"].ToString();
            }

            return ret;
        }

        /// <summary>
        /// データの行に対応するチャンネルの行を取得します
        /// </summary>
        /// <param name="r">データの行</param>
        /// <param name="channelDt">チャンネルのデータテーブル</param>
        /// <returns></returns>
        private DataRow GetChannelRow(DataRow r, DataTable channelDt)
        {
            // Matches on the same three ids as GetDispRowFilter; rows[0] needs at least one match,
            // and an unmatched data row throws IndexOutOfRangeException.
            StringBuilder filter = new StringBuilder();
            filter.Append(string.Format("epc_place_id = '{0}'", r["epc_place_id"]));
            filter.Append(" AND ");
            filter.Append(string.Format("place_id = '{0}'", r["place_id"]));
            filter.Append(" AND ");
            filter.Append(string.Format("channel_type = '{0}'", r["channel_type"]));
            DataRow[] rows = channelDt.Select(filter.ToString());
            return rows[0];
        }

        /// <summary>
        /// チャンネルの換算レートと小数点桁数でデータを演算して取得します
        /// </summary>
        /// <param name="value">電力、整数の列</param>
        /// <param name="r">チャンネルの行</param>
        /// <returns></returns>
        private double CalculateValue(object value, DataRow r)
        {
            // Both settings are parsed from text on each call; empty or non-numeric text throws
            // FormatException.
            float exchangeRate = float.Parse(r["exchange_rate"].ToString());
            int decimalPoint = int.Parse(r["decimal_point"].ToString());
            // float and double values are multiplied directly; others, such as integers or
            // strings, go through their text, where DBNull's empty text is rejected by
            // double.Parse. Rounding is away from zero, so 2.5 with 0 decimals gives 3, and 1234
            // at rate 0.1 with 1 decimal gives 123.4.
            if (value.GetType() == typeof(float))
            {
                return Math.Round((((float)value) * exchangeRate), decimalPoint, MidpointRounding.AwayFromZero);
            }
            else if (value.GetType() == typeof(double))
            {
                return Math.Round(((double)value) * exchangeRate, decimalPoint, MidpointRounding.AwayFromZero);
            }
            return Math.Round((double.Parse(value.ToString())) * exchangeRate, decimalPoint, MidpointRounding.AwayFromZero);
        }

        /// <summary>
        /// 対象のデータテーブル、対象のキーを取得します
        /// </summary>
        /// <returns></returns>
        private ArrayList GetTargetDataTableAndSortKey()
        {
            // Returns a three-item list read by position: sort text at 0, main table at 1 and
            // comparison table at 2, which stays null outside comparison mode.
            ArrayList ar = new ArrayList();
            string sort = string.Empty;
            DataTable mainDt = null;
            DataTable compDt = null;
            GraphState gs = null;

            if (_csvType == CsvType.MAIN)
            {
                gs = _mainGraphParam.GraphState;
            }
            else
            {
                gs = _compGraphParam.GraphState;
            }

            // Each sort lists time fields coarse to fine down to the table's resolution; the Date
            // range's 30-minute table adds time_type, which splits each hour into two halves.
            switch (gs.RangeState)
            {
                case GraphState.Range.Minute:
                    sort = "year, month, date, hour, minute, sec, msec";
                    mainDt = _mainGraphParam.GraphDB.DtMinutely;
                    if (_csvType == CsvType.COMP)
                    {
                        compDt = _compGraphParam.GraphDB.DtMinutely;
                    }
                    break;
                case GraphState.Range.Hour:
                    sort = "year, month, date, hour, minute";
                    mainDt = _mainGraphParam.GraphDB.DtHourly;
                    if (_csvType == CsvType.COMP)
                    {
                        compDt = _compGraphParam.GraphDB.DtHourly;
                    }
                    break;
                case GraphState.Range.Date:
                    if (gs.DateRangeState == GraphState.DateRange.Date30)
                    {
                        sort = "year, month, date, hour, time_type";
                        mainDt = _mainGraphParam.GraphDB.DtDaily30;
                        if (_csvType == CsvType.COMP)
                        {
                            compDt = _compGraphParam.GraphDB.DtDaily30;
                        }
                    }
                    else
                    {
                        sort = "year, month, date, hour";
                        mainDt = _mainGraphParam.GraphDB.DtDaily60;
                        if (_csvType == CsvType.COMP)
                        {
                            compDt = _compGraphParam.GraphDB.DtDaily60;
                        }
                    }
                    break;
                case GraphState.Range.Month:
                    sort = "year, month, date";
                    mainDt = _mainGraphParam.GraphDB.DtMonthly;
                    if (_csvType == CsvType.COMP)
                    {
                        compDt = _compGraphParam.GraphDB.DtMonthly;
                    }
                    break;
                case GraphState.Range.Year:
                    sort = "year, month";
                    mainDt = _mainGraphParam.GraphDB.DtYearly;
                    if (_csvType == CsvType.COMP)
                    {
                        compDt = _compGraphParam.GraphDB.DtYearly;
                    }
                    break;
            }

            ar.Add(sort);
            ar.Add(mainDt);
            ar.Add(compDt);

            return ar;
        }

        /// <summary>
        /// マテリアルデータテーブルからキーを取得します（加算、差分では無いので主に比較元に）。
        /// </summary>
        /// <param name="dvr">データベースから取得したデータ</param>
        /// <returns>キー</returns>
        private string GetMainKey(DataRow dvr)
        {
            // Returns only the full timestamp text; the pairing part of the key is used only in
            // comparison mode.
            string[] key = GetKey(dvr, _mainGraphParam.GraphState);
            return key[IDX_KEY];
        }

        /// <summary>
        /// DrEco認証キー登録用のデータからキーを取得します。
        /// </summary>
        /// <param name="dr">データベースから取得したデータ</param>
        /// <returns>キー</returns>
        private string GetDrEcoM2MKey(DataRow dr)
        {
            // Builds a minute-resolution key with seconds and milliseconds fixed at zero, in the
            // same yyyy/MM/dd HH:mm:ss.fff layout GetKey uses.
            return string.Format("{0}/{1:00}/{2:00} {3:00}:{4:00}:00.000",
                                dr["year"], dr["month"], dr["date"],
                                dr["hour"], dr["minute"]);
        }

        /// <summary>
        /// マテリアルデータテーブルからキーを取得します。
        /// </summary>
        /// <param name="dvr">データベースから取得したデータ</param>
        /// <param name="graphState">各種比較に</param>
        /// <returns>比較元、比較先のキー</returns>
        private string[] GetKey(DataRow dvr, GraphState graphState)
        {
            string[] key = new string[2];
            string mainKey = string.Empty;
            string compKey = string.Empty;

            // mainKey is the full timestamp; compKey keeps only the part that varies inside one
            // displayed period, so rows at the same offset in two periods share it. In the Hour
            // range minute 5 gives compKey 05 in any hour.
            switch (graphState.RangeState)
            {
                case GraphState.Range.Minute:
                    mainKey = string.Format(
                                "{0}/{1:00}/{2:00} {3:00}:{4:00}:{5:00}.{6}",
                                dvr["year"], dvr["month"], dvr["date"],
                                dvr["hour"], dvr["minute"], dvr["sec"], dvr["msec"]);
                    compKey = string.Format("{0:00}.{1}",
                                dvr["sec"], dvr["msec"]);
                    break;
                case GraphState.Range.Hour:
                    mainKey = string.Format(
                                "{0}/{1:00}/{2:00} {3:00}:{4:00}:00.000",
                                dvr["year"], dvr["month"], dvr["date"],
                                dvr["hour"], dvr["minute"]);
                    compKey = string.Format("{0:00}",
                                dvr["minute"]);
                    break;
                case GraphState.Range.Date:
                    if (graphState.DateRangeState == GraphState.DateRange.Date30)
                    {
                        // time_type 2 marks the second half of the hour, so hour 10 gives 10:30
                        // keys; any other value gives 10:00.
                        if (string.Compare(dvr["time_type"].ToString(), "2") == 0)
                        {
                            mainKey = string.Format(
                                        "{0}/{1:00}/{2:00} {3:00}:30:00.000",
                                        dvr["year"], dvr["month"], dvr["date"], dvr["hour"]);
                            compKey = string.Format("{0:00}:30",
                                        dvr["hour"]);
                        }
                        else
                        {
                            mainKey = string.Format(
                                        "{0}/{1:00}/{2:00} {3:00}:00:00.000",
                                        dvr["year"], dvr["month"], dvr["date"], dvr["hour"]);
                            compKey = string.Format("{0:00}:00",
                                        dvr["hour"]);
                        }
                    }
                    else
                    {
                        mainKey = string.Format(
                                    "{0}/{1:00}/{2:00} {3:00}:00:00.000",
                                    dvr["year"], dvr["month"], dvr["date"], dvr["hour"]);
                        compKey = string.Format("{0:00}:00",
                                    dvr["hour"]);
                    }
                    break;
                case GraphState.Range.Month:
                    mainKey = string.Format(
                                "{0}/{1:00}/{2:00} 00:00:00.000",
                                dvr["year"], dvr["month"], dvr["date"]);
                    compKey = string.Format("{0:00}",
                                dvr["date"]);
                    break;
                case GraphState.Range.Year:
                    // Year rows have no day, so day 01 is used to keep the key in the fixed format
                    // that callers parse.
                    mainKey = string.Format(
                                "{0}/{1:00}/01 00:00:00.000",
                                dvr["year"], dvr["month"]);
                    compKey = string.Format("{0:00}",
                                dvr["month"]);
                    break;
            }

            key[IDX_KEY] = mainKey;
            key[IDX_COMP_KEY] = compKey;

            return key;
        }

        /// <summary>
        /// CSVファイルに書き込みを行います。
        /// </summary>
        /// <param name="header">ヘッダ</param>
        /// <param name="dt">アイテム</param>
        private void WriteFile(ArrayList header, DataTable dt)
        {
            // The whole text is built in memory, then written with append off, so an existing file
            // is replaced; with a null table only the header line is written.
            var csvStr = new StringBuilder();
            for(int i = 0; i < header.Count; i++)
            {
                csvStr.Append(GetValueForCSV(i, header[i].ToString()));
            }
            csvStr.Append(Environment.NewLine);
            if (dt != null)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    for (int i = 0; i < dr.ItemArray.Length; i++)
                    {
                        csvStr.Append(GetValueForCSV(i, dr.ItemArray[i].ToString()));
                    }
                    csvStr.Append(Environment.NewLine);
                }
            }
            using (var sw = new StreamWriter(_fileName, false, GetEncoding()))
            {
                sw.Write(csvStr.ToString());
            }
        }

        /// <summary>
        /// CSVファイルの値を取得します。
        /// </summary>
        /// <param name="idx">配列位置</param>
        /// <param name="val">値</param>
        /// <returns>CSVの値</returns>
        private string GetValueForCSV(int idx, string val)
        {
            // Only text containing a double quote changes: quotes are doubled, and if the result
            // starts and ends with one the outer pair is trimmed. A header wrapped in quotes first
            // gains doubled quotes at both ends, then loses one at each end, so it is written with
            // single outer quotes around its text.
            string s = val;
            if (s.Contains("\""))
            {
                s = s.Replace("\"", "\"\"");
                if (s.StartsWith("\"") && s.EndsWith("\""))
                {
                    s = s.Substring(1, s.Length - 2);
                }
            }

            // Every field but the first gets a leading comma, so no line ends with a trailing
            // comma.
            if (idx == 0) return s;
            return string.Format("{0}{1}", ",", s);
        }

        /// <summary>
        /// 出力ファイルのエンコードの設定を取得します
        /// </summary>
        /// <returns></returns>
        private Encoding GetEncoding()
        {
            // Encoding.UTF8 makes StreamWriter write a byte order mark at the start of a new file;
            // otherwise the system's default encoding is used.
            if (Settings.Default.UTF8Encoding)
            {
                return Encoding.UTF8;
            }
            return Encoding.Default;
        }
        #endregion
    }
}
