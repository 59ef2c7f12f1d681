/*
 * Reads per-channel measurement summaries from an SQLite file into DataTables at minute, hour,
 * day, month and year granularity. The constructor loads the channel and datatype tables.
 * GetGraphData loads the tables for one moment and caches by year, month, date, hour and minute
 * strings, so it only reloads the granularities whose key changed. GetCsvData clears those keys
 * and loads a single granularity. Every query goes through LoadDataTable, which opens and closes
 * the one shared connection. Minute rows are built in memory from the JSON detail_value of the
 * hourly rows, so the hourly table has to be loaded first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Web.Script.Serialization;

namespace EnergyViewer.Common
{
    public class XDBGraphUtil
    {
        public DataTable DtDatatype
        {
            get { return dtDatatype; }
            set { dtDatatype = value; }
        }

        public DataTable DtChannel
        {
            get { return dtChannel; }
            set { dtChannel = value; }
        }

        public DataTable DtTables
        {
            get { return dtTables; }
            set { dtTables = value; }
        }

        public DataTable DtMinutely
        {
            get { return dtMinutely; }
            set { dtMinutely = value; }
        }

        public int MinuteDataCount
        {
            get { return _minuteDataCount; }
            set { _minuteDataCount = value; }
        }

        public MSecTypes MSecType
        {
            get { return _msecType; }
        }

        /// <summary>
        /// Returns a new array of twelve slots spaced by _baseValue: 0, 83, 166, up to 913.
        /// GetMinutelyData snaps each millisecond reading to one of these slots.
        /// </summary>
        public int[] MSec2Table
        {
            get {
                int[] msTable = new int[12];
                for (int i = 0; i < 12; i++)
                {
                    msTable[i] = i * _baseValue;
                }
                return msTable;
            }
        }

        public DataTable DtHourly
        {
            get { return dtHourly; }
            set { dtHourly = value; }
        }

        public DataTable DtDaily30
        {
            get { return dtDaily30; }
            set { dtDaily30 = value; }
        }

        public DataTable DtDaily60
        {
            get { return dtDaily60; }
            set { dtDaily60 = value; }
        }

        public DataTable DtMonthly
        {
            get { return dtMonthly; }
            set { dtMonthly = value; }
        }

        public DataTable DtYearly
        {
            get { return dtYearly; }
            set { dtYearly = value; }
        }

        public DateTime StartDataDate
        {
            get { return startDataDate; }
            set { startDataDate = value; }
        }

        public DateTime EndDataDate
        {
            get { return endDataDate; }
            set { endDataDate = value; }
        }

        private DataTable dtTablesAll;
        /// <summary>
        /// Built from T_Tables on the first read and cached after that. A setter call replaces the
        /// cache.
        /// </summary>
        public DataTable DtTablesALL
        {
            get
            {
                if (dtTablesAll == null)
                {
                    dtTablesAll = GetTablesAllDate();
                }
                return dtTablesAll;
            }
            set { dtTablesAll = value; }
        }

        private JavaScriptSerializer _jsSerializer = new JavaScriptSerializer();
        /// <summary>
        /// These keys hold the last period that GetGraphData loaded. It compares concatenations of
        /// them with its arguments to decide what to reload, and GetCsvData empties them to force a
        /// full reload on the next call.
        /// </summary>
        private string _year = String.Empty;
        private string _month = String.Empty;
        private string _date = String.Empty;
        private string _hour = String.Empty;
        private string _minute = String.Empty;
        public enum MSecTypes { ms60 = 0, ms600 = 1, ms720 = 2 }
        private static int _baseValue = 83;
        private SQLiteConnection Conn;

        private DataTable dtDatatype = new DataTable();
        private DataTable dtChannel = new DataTable();
        private DataTable dtTables = new DataTable();
        private DataTable dtMinutely = new DataTable();
        private DataTable dtHourly = new DataTable();
        private DataTable dtDaily30 = new DataTable();
        private DataTable dtDaily60 = new DataTable();
        private DataTable dtMonthly = new DataTable();
        private DataTable dtYearly = new DataTable();

        private DateTime startDataDate = DateTime.Now;
        private DateTime endDataDate = DateTime.Now;
        private int _minuteDataCount;
        /// <summary>
        /// Set by GetMinutelyData from the millisecond parts it parses; it only returns to ms60 in
        /// the no-data branch of GetGraphData.
        /// </summary>
        private MSecTypes _msecType;

        public XDBGraphUtil()
        {
        }

        /// <summary>
        /// If the file is missing, Conn stays null and the channel and datatype tables stay empty,
        /// so the query methods depend on a file that existed at construction.
        /// </summary>
        public XDBGraphUtil(string dbPath)
        {
            if (!File.Exists(dbPath)) return;

            Conn = new SQLiteConnection("Data Source=" + dbPath);
            GetChannel();
            GetDatatype();
        }

        public string GetPropertyState()
        {
            return XDBFileUtil.T_Property.GetValue(Conn, XDBFileUtil.T_Property.tags.save_state);
        }

        /// <summary>
        /// GetPropertyStart and GetPropertyEnd read the raw property value and reformat it with
        /// GRAPH_DATE_FORMAT.
        /// </summary>
        public string GetPropertyStart()
        {
            string _value = XDBFileUtil.T_Property.GetValue(Conn, XDBFileUtil.T_Property.tags.start);
            return XDBFileUtil.StringToFormatDateTimeString(_value, Constants.GRAPH_DATE_FORMAT);
        }

        public string GetPropertyEnd()
        {
            string _value = XDBFileUtil.T_Property.GetValue(Conn, XDBFileUtil.T_Property.tags.end);
            return XDBFileUtil.StringToFormatDateTimeString(_value, Constants.GRAPH_DATE_FORMAT);
        }

        /// <summary>
        /// Opens the connection itself and closes it in finally, even when the insert fails. The
        /// catch only rethrows.
        /// </summary>
        public void SavePropertyState(string state)
        {
            try
            {
                Conn.Open();

                using (SQLiteCommand cmd = Conn.CreateCommand())
                {
                    XDBFileUtil.T_Property.Insert(cmd, XDBFileUtil.T_Property.tags.save_state, state);
                }
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                Conn.Close();
            }
        }

        public void GetChannel()
        {
            dtChannel = GetChannelData();
        }

        /// <summary>
        /// Returns one row per channel joined to its datatype, ordered by epc_place_id and then
        /// place_id. The inner join drops channels whose data_type_id has no T_Datatype row.
        /// </summary>
        private DataTable GetChannelData()
        {
            string sql = @"
select 
	epc_place_id
,	place_id 
,	channel_type
,	channel_label
,	channel_user_label
,	c.data_type_id as data_type_id
,	exchange_rate
,	summary_type
,	channel_id
,	channel_column
,	decimal_point
from T_Channel c
inner join T_Datatype d on c.data_type_id = d.data_type_id
order by epc_place_id, place_id
";
            DataTable rowsData = new DataTable();

            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;
                rowsData = this.LoadDataTable(cmd);
            }
            rowsData.TableName = "T_Channel";
            return rowsData;
        }

        public void GetDatatype()
        {
            dtDatatype = GetDatatypeData();
        }

        /// <summary>
        /// Because of the inner join, only datatypes used by some channel appear. DISTINCT
        /// collapses rows that are equal in every selected column, and the result is sorted by
        /// view_order.
        /// </summary>
        private DataTable GetDatatypeData()
        {
            string sql = @"
select distinct
	d.data_type_id as data_type_id
,	data_type_label 
,	modify_flag
,	energy_flag
,	channel_column
,	view_order
,	unit
,	logarithmic_flag
,	decimal_point
from T_Datatype d 
inner join T_Channel c on c.data_type_id = d.data_type_id
order by view_order
";
            DataTable rowsData = new DataTable();

            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;
                rowsData = this.LoadDataTable(cmd);
                rowsData.TableName = "T_Datatype";
            }
            return rowsData;
        }

        /// <summary>
        /// Lists the T_Tables entries for one day. GetGraphData treats an empty result as no data
        /// for that day.
        /// </summary>
        private DataTable GetTables(string year, string month, string date)
        {
            var sql = @"
select 
    year 		
,	month 
,	date 	
,	epc_place_id
,	place_id
,	channel_type
from T_Tables
where
    year = @year
and month = @month
and date = @date
";
            DataTable rowsData = new DataTable();

            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.Parameters.AddWithValue("@year", year);
                cmd.Parameters.AddWithValue("@month", month);
                cmd.Parameters.AddWithValue("@date", date);
                rowsData = this.LoadDataTable(cmd);
            }
            return rowsData;
        }

        /// <summary>
        /// Returns one row per distinct year, month and date in T_Tables. This feeds the lazy
        /// DtTablesALL cache.
        /// </summary>
        private DataTable GetTablesAllDate()
        {
            var sql = @"
select 
    year 		
,	month 
,	date 	
from T_Tables
group by
    year 		
,	month 
,	date 	
";
            DataTable rowsData = new DataTable();


            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;

                rowsData = this.LoadDataTable(cmd);
            }
            return rowsData;
        }

        /// <summary>
        /// Reads the dtTablesAll field directly, so DtTablesALL must have been read or set first.
        /// With all three parts given, the filter becomes year = 'Y' and month = 'M' and date =
        /// 'D'; with only a year, it is just year = 'Y'.
        /// </summary>
        private bool IsExistTables(string year, string month, string date)
        {
            string select = "";

            if (!string.IsNullOrEmpty(year))
            {
                select = "year = '{0}'";
            }
            if (!string.IsNullOrEmpty(month))
            {
                select += " and month = '{1}'";
            }
            if (!string.IsNullOrEmpty(date))
            {
                select += " and date = '{2}'";
            }
            DataRow[] rows = dtTablesAll.Select(string.Format(select, year, month, date));
            if (rows.Length > 0)
            {
                return true;
            }
            return false;
        }

        public void GetGraphData(DateTime datetime)
        {
            // The month, day, hour and minute are padded to two digits, and the year is used as
            // is. These strings feed both the WHERE parameters and the day table name.
            GetGraphData(datetime.Year.ToString(),
                        datetime.Month.ToString("00"),
                        datetime.Day.ToString("00"),
                        datetime.Hour.ToString("00"),
                        datetime.Minute.ToString("00"));
        }

        /// <summary>
        /// Coarse keys are updated only after the finer checks run. While a finer level is tested,
        /// the older year, month and date are still in the key, so any coarser change also reloads
        /// every finer table.
        /// </summary>
        public void GetGraphData(string year, string month, string date, string hour, string minute)
        {
            dtTables = GetTables(year, month, date);
            if (dtTables.Rows.Count > 0)
            {
                // Example: only the date changes. This key differs because _date is still the old
                // value, so the hour reloads and _hour is set. The minute key below still differs
                // and reloads, and then the date block stores the new _date.
                if (_year + _month + _date + _hour != year + month + date + hour)
                {
                    _hour = hour;
                    dtHourly = GetHourlyData(year, month, date, hour);
                }

                // This has to come after the hourly block, because GetMinutelyData reads its rows
                // from DtHourly.
                if (_year + _month + _date + _hour + _minute != year + month + date + hour + minute)
                {
                    _minute = minute;
                    _minuteDataCount = 0;
                    dtMinutely = GetMinutelyData(year, month, date, hour, minute);
                }

                if (_year + _month + _date != year + month + date)
                {
                    _date = date;
                    dtDaily30 = GetDailyData30(year, month, date);
                    dtDaily60 = GetDailyData60(year, month, date);
                }
            }
            else
            {
                // No T_Tables rows exist for the day. The cache keys are still recorded, and the
                // rows of the day-level tables are emptied. Tables that have no columns yet get
                // the shared column set, so the views can still bind to them.
                _minute = minute;
                _minuteDataCount = 0;
                _msecType = MSecTypes.ms60;
                _hour = hour;
                _date = date;
                dtMinutely.Rows.Clear();
                dtHourly.Rows.Clear();
                dtDaily30.Rows.Clear();
                dtDaily60.Rows.Clear();
                AddTableColomns(dtMinutely);
                AddTableColomns(dtHourly);
                AddTableColomns(dtDaily30);
                AddTableColomns(dtDaily60);
            }

            // Month and year data come from the per-year table, so they are checked in both
            // branches, regardless of whether the day has data.
            if (_year + _month != year + month)
            {
                _month = month;
                dtMonthly = GetMonthlyData(year, month);
            }

            if (_year != year)
            {
                _year = year;
                dtYearly = GetYearlyData(year);
            }
        }

        /// <summary>
        /// Clearing the keys makes the next GetGraphData reload everything, because this call
        /// replaces single tables out of step with the keys. It returns false when the requested
        /// table is empty. A Range or DateRange value not matched here loads nothing and returns
        /// true.
        /// </summary>
        public bool GetCsvData(string year, string month, string date, string hour, GraphState.Range range, GraphState.DateRange dateRange)
        {
            _year = _month = _date = _hour = _minute = String.Empty;
            if (range == GraphState.Range.Hour)
            {
                dtHourly = GetHourlyData(year, month, date, hour);
                if (dtHourly.Rows.Count == 0)
                {
                    return false;
                }
            }
            else if (range == GraphState.Range.Date)
            {
                if (dateRange == GraphState.DateRange.Date30)
                {
                    dtDaily30 = GetDailyData30(year, month, date);
                    if (dtDaily30.Rows.Count == 0)
                    {
                        return false;
                    }

                }
                else if (dateRange == GraphState.DateRange.Date60)
                {
                    dtDaily60 = GetDailyData60(year, month, date);
                    if (dtDaily60.Rows.Count == 0)
                    {
                        return false;
                    }
                }
            }
            else if (range == GraphState.Range.Month)
            {
                dtMonthly = GetMonthlyData(year, month);
                if (dtMonthly.Rows.Count == 0)
                {
                    return false;
                }
            }
            else if (range == GraphState.Range.Year)
            {
                dtYearly = GetYearlyData(year);
                if (dtYearly.Rows.Count == 0)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Builds one row per JSON entry in the matching hourly rows. Each row copies its value
        /// into sum, ave, min and max with a count of 1. Along the way it records the widest entry
        /// count in _minuteDataCount and updates _msecType.
        /// </summary>
        private DataTable GetMinutelyData(string year, string month, string date, string hour, string minute)
        {
            DataTable dt = new DataTable();
            dt.Columns.Add("year");
            dt.Columns.Add("month");
            dt.Columns.Add("date");
            dt.Columns.Add("hour");
            dt.Columns.Add("minute");
            dt.Columns.Add("sec");
            dt.Columns.Add("msec");
            dt.Columns.Add("epc_place_id");
            dt.Columns.Add("place_id");
            dt.Columns.Add("channel_type");
            dt.Columns.Add("summary_type");
            dt.Columns.Add("value");
            dt.Columns.Add("sum");
            dt.Columns.Add("ave");
            dt.Columns.Add("min");
            dt.Columns.Add("max");
            dt.Columns.Add("count");
            dt.Columns.Add("msec2");

            // With no hourly rows, only the columns are returned.
            if (DtHourly.Rows.Count == 0) return dt;
            DataRow[] rows = DtHourly.Select(string.Format("minute = '{0}'", minute));

            foreach (DataRow row in rows)
            {
                string json = row["detail_value"].ToString();
                // Hourly rows without detail are skipped, so they add no minute rows.
                if (json == "")
                {
                    continue;
                }
                SortedList<string, decimal> list = _jsSerializer.Deserialize<SortedList<string, decimal>>(json);
                foreach (string _key in list.Keys)
                {
                    // Each key must contain a dot. For example, "12.500" gives sec "12" and msec
                    // "500".
                    string[] _ms = _key.Split('.');
                    DataRow r = dt.NewRow();
                    r["year"] = year;
                    r["month"] = month;
                    r["date"] = date;
                    r["hour"] = hour;
                    r["minute"] = row["minute"];
                    r["sec"] = _ms[0];
                    r["msec"] = _ms[1];
                    r["epc_place_id"] = row["epc_place_id"];
                    r["place_id"] = row["place_id"];
                    r["channel_type"] = row["channel_type"];
                    r["summary_type"] = row["summary_type"];
                    r["value"] = list[_key];
                    r["sum"] = list[_key];
                    r["ave"] = list[_key];
                    r["min"] = list[_key];
                    r["max"] = list[_key];
                    r["count"] = 1;

                    // A value is snapped to the first slot closer than 41, which is 83 / 2 in
                    // integer division. For example, 500 is 2 away from 498, so it becomes "498".
                    // A value such as 42 is 42 from slot 0 and 41 from slot 83, matches no slot,
                    // and leaves msec2 unset.
                    int _val = int.Parse(_ms[1]);
                    foreach (int _msTable in MSec2Table)
                    {
                        if (Math.Abs(_val - _msTable) < (_baseValue / 2))
                        {
                            r["msec2"] = _msTable.ToString("000");
                            break;
                        }
                    }

                    // Any millisecond part that is not a multiple of 100 makes the type ms720 for
                    // good. Otherwise, a part of 100 or more makes it ms600.
                    if (_val % 100 > 0)
                    {
                        _msecType = MSecTypes.ms720;
                    }
                    if (_val / 100 > 0 && _msecType != MSecTypes.ms720)
                    {
                        _msecType = MSecTypes.ms600;
                    }

                    dt.Rows.Add(r);
                }
                // Tracks the largest number of entries that any single hourly row holds.
                if (_minuteDataCount < list.Count)
                {
                    _minuteDataCount = list.Count;
                }
            }
            return dt;
        }

        /// <summary>
        /// Returns the unaggregated rows of that day's table for one hour. Each row has its own ave
        /// of sum / count and the detail_value JSON that GetMinutelyData expands.
        /// </summary>
        private DataTable GetHourlyData(string year, string month, string date, string hour)
        {
            var sql = @"
select 
    year 		
,	month 
,	date 	
,	hour 	
,	minute 	
,	epc_place_id
,	place_id
,	channel_type
,	summary_type
,	time_type
,	value 
,	sum 
,	count 
,	max 
,	min 
,	sum / count as ave 
,	detail_value 
from {0}
where
    year = @year
and month = @month
and date = @date
and hour = @hour
";
            sql = string.Format(sql, ConvertTableName(year, month, date));


            DataTable rowsData = new DataTable();

            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.Parameters.AddWithValue("@year", year);
                cmd.Parameters.AddWithValue("@month", month);
                cmd.Parameters.AddWithValue("@date", date);
                cmd.Parameters.AddWithValue("@hour", hour);
                rowsData = this.LoadDataTable(cmd);
            }
            return rowsData;
        }

        /// <summary>
        /// Aggregates each hour separately for time_type 1 and 2, so an hour can yield two rows per
        /// channel. The averages are recomputed as SUM(sum) / SUM(count), not as a mean of the row
        /// averages.
        /// </summary>
        private DataTable GetDailyData30(string year, string month, string date)
        {
            var sql = @"
select 
    year 		
,	month 
,	date 	
,	hour 	
,	epc_place_id
,	place_id
,	channel_type
,	summary_type
,	time_type
,	SUM(value) as value
,	SUM(sum) as sum
,	SUM(count) as count
,	MAX(max) as max
,	MIN(min) as min
,	SUM(sum) / SUM(count) as ave
from {0}
where
    year = @year
and month = @month
and date = @date
and time_type = '1'
group by
    year, month, date, hour, epc_place_id, place_id, channel_type, summary_type, time_type
union
select 
    year 		
,	month 
,	date 	
,	hour 	
,	epc_place_id
,	place_id
,	channel_type
,	summary_type
,	time_type
,	SUM(value) as value
,	SUM(sum) as sum
,	SUM(count) as count
,	MAX(max) as max
,	MIN(min) as min
,	SUM(sum) / SUM(count) as ave
from {0}
where
    year = @year
and month = @month
and date = @date
and time_type = '2'
group by
    year, month, date, hour, epc_place_id, place_id, channel_type, summary_type, time_type
order by
    year, month, date, hour, epc_place_id, place_id, channel_type, summary_type, time_type
";
            sql = string.Format(sql, ConvertTableName(year, month, date));


            DataTable rowsData = new DataTable();

            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.Parameters.AddWithValue("@year", year);
                cmd.Parameters.AddWithValue("@month", month);
                cmd.Parameters.AddWithValue("@date", date);
                rowsData = this.LoadDataTable(cmd);
            }
            return rowsData;
        }

        /// <summary>
        /// Same per-hour aggregation as GetDailyData30, but time_type is not split, so each hour
        /// gives one row per channel.
        /// </summary>
        private DataTable GetDailyData60(string year, string month, string date)
        {
            var sql = @"
select 
    year 		
,	month 
,	date 	
,	hour 	
,	epc_place_id
,	place_id
,	channel_type
,	summary_type
,	SUM(value) as value
,	SUM(sum) as sum
,	SUM(count) as count
,	MAX(max) as max
,	MIN(min) as min
,	SUM(sum) / SUM(count) as ave
from {0}
where
    year = @year
and month = @month
and date = @date
group by
    year, month, date, hour, epc_place_id, place_id, channel_type, summary_type
";
            sql = string.Format(sql, ConvertTableName(year, month, date));


            DataTable rowsData = new DataTable();

            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.Parameters.AddWithValue("@year", year);
                cmd.Parameters.AddWithValue("@month", month);
                cmd.Parameters.AddWithValue("@date", date);
                rowsData = this.LoadDataTable(cmd);
            }
            return rowsData;
        }

        /// <summary>
        /// Passing an empty date selects the per-year table, which is then grouped by date to give
        /// one row per day and channel.
        /// </summary>
        private DataTable GetMonthlyData(string year, string month)
        {
            var sql = @"
select 
    year 		
,	month 
,	date 	
,	epc_place_id
,	place_id
,	channel_type
,	summary_type
,	SUM(value) as value
,	SUM(sum) as sum
,	SUM(count) as count
,	MAX(max) as max
,	MIN(min) as min
,	SUM(sum) / SUM(count) as ave
from {0}
where
    year = @year
and month = @month
group by
    year, month, date, epc_place_id, place_id, channel_type, summary_type
";
            sql = string.Format(sql, ConvertTableName(year, month, string.Empty));


            DataTable rowsData = new DataTable();

            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.Parameters.AddWithValue("@year", year);
                cmd.Parameters.AddWithValue("@month", month);
                try
                {
                    rowsData = this.LoadDataTable(cmd);
                }
                catch (System.Data.SQLite.SQLiteException)
                {

                    // If the query throws SQLiteException, the empty table gets the shared column
                    // set, so the caller sees the usual columns with no rows.
                    AddTableColomns(rowsData);
                }
            }
            return rowsData;
        }

        /// <summary>
        /// Groups the per-year table by month, giving one row per month and channel. A query
        /// failure is handled the same way as in GetMonthlyData.
        /// </summary>
        private DataTable GetYearlyData(string year)
        {
            var sql = @"
select 
    year 		
,	month 
,	epc_place_id
,	place_id
,	channel_type
,	summary_type
,	SUM(value) as value
,	SUM(sum) as sum
,	SUM(count) as count
,	MAX(max) as max
,	MIN(min) as min
,	SUM(sum) / SUM(count) as ave
from {0}
where
    year = @year
group by
    year, month, epc_place_id, place_id, channel_type, summary_type
";
            sql = string.Format(sql, ConvertTableName(year, string.Empty, string.Empty));


            DataTable rowsData = new DataTable();

            using (SQLiteCommand cmd = Conn.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.Parameters.AddWithValue("@year", year);
                try
                {
                    rowsData = this.LoadDataTable(cmd);
                }
                catch (System.Data.SQLite.SQLiteException)
                {
                    AddTableColomns(rowsData);
                }
            }
            return rowsData;
        }

        /// <summary>
        /// Does nothing to a table that already has columns. Otherwise it adds the union of the
        /// columns that the minute, hour and aggregate queries produce.
        /// </summary>
        private void AddTableColomns(DataTable dt)
        {
            if (dt.Columns.Count == 0)
            {
                dt.Columns.Add("year");
                dt.Columns.Add("month");
                dt.Columns.Add("date");
                dt.Columns.Add("hour");
                dt.Columns.Add("minute");
                dt.Columns.Add("sec");
                dt.Columns.Add("msec");
                dt.Columns.Add("msec2");
                dt.Columns.Add("epc_place_id");
                dt.Columns.Add("place_id");
                dt.Columns.Add("channel_type");
                dt.Columns.Add("summary_type");
                dt.Columns.Add("time_type");
                dt.Columns.Add("value");
                dt.Columns.Add("sum");
                dt.Columns.Add("ave");
                dt.Columns.Add("min");
                dt.Columns.Add("max");
                dt.Columns.Add("count");
            }

        }

        /// <summary>
        /// An empty date selects the per-year table "S_" + year. Otherwise the year, month and date
        /// strings are concatenated into the per-day table name.
        /// </summary>
        private string ConvertTableName(string year, string month, string date)
        {
            string tableName;
            if (string.IsNullOrEmpty(date))
            {
                tableName = "S_" + year;
            }
            else
            {
                tableName = "S_" + year + month + date;
            }

            // The name is wrapped in double quotes with inner quotes doubled, so it is read as an
            // SQLite identifier. Only the name is spliced into the SQL, and the filter values go
            // in as parameters.
            return "\"" + tableName.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>
        /// Opens the shared connection for each query and closes it in finally, even when the fill
        /// throws. Callers therefore never get back an open connection, and the catch only
        /// rethrows.
        /// </summary>
        private DataTable LoadDataTable(SQLiteCommand cmd)
        {
            DataTable dt = new DataTable();
            try
            {
                Conn.Open();

                // Filled through the adapter, which adds no primary key: DataTable.Load would take
                // the S_ table's key, which lacks time_type, and drop the half-hour rows.
                new SQLiteDataAdapter(cmd).Fill(dt);
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                Conn.Close();
            }

            return dt;
        }

    }
}
