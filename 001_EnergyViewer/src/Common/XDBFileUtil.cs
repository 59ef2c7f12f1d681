/*
 * Manages the SQLite files the viewer works on: fixed paths under the work directory, creating,
 * copying and deleting files, and clearing the read-only flag, plus nested static classes that
 * each wrap one table or one family of tables. CreateDB builds the fixed tables T_Tables,
 * T_Channel and T_Property and records the format version. Day tables (S_Date), year tables
 * (S_Year) and T_Datatype are created by separate calls. Measurements enter day tables through
 * S_Date.Insert, which merges with a stored row on conflict; T_Tables.MakeTable then indexes which
 * days hold which channels, T_Channel.Init derives the channel list from that index, and
 * S_Year.MakeYearSummary rolls a day into its year table by joining T_Channel and T_Datatype, so
 * those must be filled first. Table methods use a connection or command from the caller; only
 * T_Property.GetValue opens a closed connection itself.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;

namespace EnergyViewer.Common
{
    public static class XDBFileUtil
    {
        /// <summary>
        /// Format version that CreateDB writes to T_Property. VersionCheck compares only the part
        /// before the first dot, so a file marked 2.x passes and a file marked 1.x or 3.x fails.
        /// </summary>
        public static readonly string _XDB_VERSION = "2.0";

        /// <summary>
        /// All working copies live in Constants.WORK_DIR, so Clear removes every one of them along
        /// with anything else in that directory.
        /// </summary>
        public static readonly string CurrentDB = System.IO.Path.Combine(Constants.WORK_DIR, "current.xdb");
        public static readonly string BackupDB = System.IO.Path.Combine(Constants.WORK_DIR, "backup.xdb");
        public static readonly string WorkDB = System.IO.Path.Combine(Constants.WORK_DIR, "work.xdb");
        /// <summary>
        /// Path template, not a usable path: the {0} placeholder must be filled with string.Format
        /// before use, so an argument of 1 gives comp1.xdb.
        /// </summary>
        public static readonly string CompDB = System.IO.Path.Combine(Constants.WORK_DIR, "comp{0}.xdb");

        /// <summary>
        /// Returns false for a missing file instead of throwing, so DeleteReadonly and CopyDB can
        /// pass a destination that does not exist yet.
        /// </summary>
        public static bool IsReadonly(string db)
        {
            if (!System.IO.File.Exists(db))
            {
                return false;
            }

            System.IO.FileAttributes attr = System.IO.File.GetAttributes(db);

            return ((attr & System.IO.FileAttributes.ReadOnly) == System.IO.FileAttributes.ReadOnly);
        }

        /// <summary>
        /// 読み取り専用属性を削除する
        /// </summary>
        public static void DeleteReadonly(string db)
        {
            // 今のXDBファイルがリードオンリー属性なら削除する
            if (IsReadonly(db))
            {
                // Only the ReadOnly bit is cleared; other attributes such as Hidden or Archive are
                // written back unchanged.
                System.IO.FileAttributes attr = System.IO.File.GetAttributes(db);

                // 読み取り専用属性を削除
                attr &= ~System.IO.FileAttributes.ReadOnly;

                System.IO.File.SetAttributes(db, attr);
            }
        }

        /// <summary>
        /// Removes the whole work directory recursively. A failure, for example a file still held
        /// open, is logged at Info level and swallowed, so the caller carries on with whatever is
        /// left.
        /// </summary>
        public static void Clear()
        {
            // てんぽらりクリア
            if (System.IO.Directory.Exists(Constants.WORK_DIR))
            {
                try
                {
                    System.IO.Directory.Delete(Constants.WORK_DIR, true);
                }
                catch (Exception e)
                {
                    Util.Logger.ForDebug.Write(Util.LogLevel.Info, System.Reflection.MethodBase.GetCurrentMethod(), "Delete Failed：" + Constants.WORK_DIR + ":" + e.ToString());
                }
            }
        }

        /// <summary>
        /// xdbファイルを作成する
        /// </summary>
        public static void CreateDB(string db)
        {
            // テンポラリディレクトリがなければ作成しておく
            if (!System.IO.Directory.Exists(Constants.WORK_DIR))
            {
                // The folder must exist before the connection opens, because SQLite creates the
                // database file but not missing directories.
                System.IO.Directory.CreateDirectory(Constants.WORK_DIR);
            }

            // すでに作成されていたら削除後作成する
            DeleteDB(db);

            // XDBファイル作成
            using (SQLiteConnection cnn = new SQLiteConnection("Data Source=" + db))
            using (SQLiteCommand cmd = cnn.CreateCommand())
            {
                // Opening the connection creates a new empty database file, since the old one was
                // just deleted. DeleteDB rethrows when it cannot remove the old file, so creation
                // stops before reaching this point.
                cnn.Open();

                // XDB用テーブル作成
                cmd.CommandText = @"
CREATE TABLE T_Tables (
    year            text(4) NOT NULL,
    month           text(2) NOT NULL,
    date            text(2) NOT NULL,
    epc_place_id    text NOT NULL,
    place_id        text NOT NULL,
    channel_type    text NOT NULL,
    PRIMARY KEY (year, month, date, epc_place_id, place_id, channel_type)
);
CREATE TABLE T_Channel (
    epc_place_id		text NOT NULL,
    place_id			text NOT NULL,
    channel_type		text NOT NULL,
    channel_label		text NOT NULL,
    channel_user_label	text NOT NULL,
    data_type_id        text NOT NULL,
    exchange_rate		,
    summary_type        text NOT NULL,
    channel_id          text NOT NULL,
    PRIMARY KEY (epc_place_id, place_id, channel_type)
);
CREATE TABLE T_Property (
    tag		        text NOT NULL,
    value			text NOT NULL,
    PRIMARY KEY (tag)
);
";

                // The three CREATE TABLE statements run as one batch. Day and year summary tables
                // and T_Datatype are not part of this schema; S_Date.Create, S_Year.Create and
                // T_Datatype.Create add them later.
                cmd.ExecuteNonQuery();

                // バージョン情報
                T_Property.Insert(cmd, T_Property.tags.data_version, _XDB_VERSION);
            }
        }

        /// <summary>
        /// xdbのバージョンチェックを行う。
        /// <para>x.0.0が同一ならtrueを返します</para>
        /// </summary>
        public static bool VersionCheck(string db)
        {
            // Opens its own connection. If the file has no data_version row, GetValue returns an
            // empty string, which splits into one empty part that never equals the current major
            // version, so the result is false. Example: stored 2.3 splits into 2 and 3 and the
            // current 2.0 into 2 and 0; the first parts are both 2, so the result is true.
            using (SQLiteConnection cnn = new SQLiteConnection("Data Source=" + db))
            {
                cnn.Open();

                var ver = T_Property.GetValue(cnn, T_Property.tags.data_version).Split('.');
                var curr = _XDB_VERSION.Split('.');

                bool result = (ver[0] == curr[0]);

                return result;
            }
        }

        /// <summary>
        /// Creates the destination folder if needed and clears a read-only flag on an existing
        /// destination, because File.Copy with overwrite fails on a read-only target file.
        /// </summary>
        public static void CopyDB(string sourceFileName, string distFileName)
        {
            // 出力先フォルダ
            string distDir = System.IO.Path.GetDirectoryName(distFileName);
            if (!System.IO.Directory.Exists(distDir))
            {
                System.IO.Directory.CreateDirectory(distDir);
            }

            //コピー先のファイルが存在していて、読み取り専用属性が付いていたら、
            //読み取り専用属性を解除する
            DeleteReadonly(distFileName);

            //ファイルをコピーする
            System.IO.File.Copy(@sourceFileName, distFileName, true);
        }


        /// <summary>
        /// xdbファイルを削除
        /// </summary>
        public static void DeleteDB(string db)
        {

            // A missing file is not an error. A file that exists but cannot be removed, for
            // example because it is read-only or still open, is logged and the exception is thrown
            // again to the caller.
            if (System.IO.File.Exists(db))
            {
                try
                {
                    System.IO.File.Delete(db);
                }
                catch (Exception e)
                {
                    Util.Logger.ForDebug.Write(Util.LogLevel.Info, System.Reflection.MethodBase.GetCurrentMethod(), "Delete Failed：" + db + ":" + e.ToString());
                    throw e;
                }
            }
        }

        /// <summary>
        /// Looks up a channel type in the in-memory table Constants.CHANNEL_TYPE_INFO_DT by its
        /// CHANNEL_TYPE_ID column. Returns the first matching row, or null when nothing matches.
        /// The value sits in single quotes inside a DataTable filter expression, so it is compared
        /// as a string.
        /// </summary>
        public static DataRow getDataTypeInfo(string channel_type)
        {
            //「計測データ項目種別」表から該当する行を見つける
            DataRow[] drs = Constants.CHANNEL_TYPE_INFO_DT.Select(string.Format("[{0}] = '{1}'", "CHANNEL_TYPE_ID", channel_type));
            if (0 < drs.Length)
            {
                return drs[0];
            }
            return null;
        }

        /// <summary>
        /// 書式指定文字列のハンドラ
        /// </summary>
        static public string StringToFormatDateTimeString(String s, String format)
        {
            // Parses with the current culture's rules but formats with the invariant culture, so
            // the output does not depend on the machine's locale. A string that DateTime.Parse
            // cannot read raises FormatException.
            var dst = DateTime.Parse(s).ToString(format, System.Globalization.DateTimeFormatInfo.InvariantInfo);
            return dst;
        }
        /// <summary>
        /// 書式指定文字列を整形する
        /// </summary>
        static public string DateTimeToFormatDateTimeString(DateTime d, String format)
        {
            // Applies the same invariant formatting to a DateTime already in hand, so a format
            // such as yyyyMMdd always gives an eight-digit string.
            var dst = d.ToString(format, System.Globalization.DateTimeFormatInfo.InvariantInfo);
            return dst;
        }

        /// <summary>
        /// Wraps T_Tables, an index with one row for each day and channel key (epc_place_id,
        /// place_id, channel_type) that has data in a day table.
        /// </summary>
        public static class T_Tables
        {
            /// <summary>
            /// 日付テーブル一覧を取得
            /// </summary>
            public static DataTable GetDateTableList(SQLiteConnection cnn)
            {
                // Joining the year, month and date strings gives the same suffix S_Date uses for
                // its table names, and grouping gives one row per day. Each TableName, prefixed
                // with S_, is therefore a day table name.
                string sql = @"
select 	
    year || month || date AS TableName
from T_Tables
group by year, month, date
";
                DataTable table = new DataTable();
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    cmd.CommandText = sql;
                    using (SQLiteDataReader dr = cmd.ExecuteReader())
                    {
                        table.Load(dr);
                    }
                }
                return table;
            }

            /// <summary>
            /// 年一覧を取得
            /// </summary>
            public static DataTable GetYearTableList(SQLiteConnection cnn)
            {

                // Returns one row per distinct year under the column tableName. That value is also
                // the suffix S_Year uses for year table names.
                string sql = @"
select 	
    year AS tableName
from T_Tables
group by year
";
                DataTable table = new DataTable();
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    cmd.CommandText = sql;
                    using (SQLiteDataReader dr = cmd.ExecuteReader())
                    {
                        table.Load(dr);
                    }
                }
                return table;

            }

            /// <summary>
            /// Ｓテーブル一覧からＴテーブルを再生成
            /// </summary>
            public static void MakeTable(SQLiteConnection cnn, List<string> tableNames)
            {

                // トランザクション開始
                using (SQLiteTransaction trans = cnn.BeginTransaction())
                {
                    // ファイル名順なので日付の古い順になる
                    tableNames.Sort();
                    // The list is sorted in place, so the caller's list order changes. All day
                    // tables are indexed inside one transaction: if any Insert throws, the
                    // transaction is disposed without Commit and none of the new rows are kept.
                    foreach (string tableName in tableNames)
                    {
                        Insert(cnn, tableName);
                    }
                    trans.Commit();

                }
            }

            /// <summary>
            /// Copies each distinct combination of year, month, date and channel key from day table
            /// S_{table} into T_Tables. That combination is the primary key, so insert or replace
            /// makes rerunning the same day harmless. The table argument is the day suffix, not the
            /// full table name.
            /// </summary>
            public static void Insert(SQLiteConnection cnn, string table)
            {

                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    string sql = @"
insert or replace into T_Tables (
    year, 
    month, 
    date, 
    epc_place_id, 
    place_id, 
    channel_type
) select distinct
    year,
    month,
    date,
    epc_place_id,
    place_id,
    channel_type
  from S_{0}
";
                    cmd.CommandText = string.Format(sql, table);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Handles the per-day detail tables, each named S_ followed by the year, month and date
        /// strings. Each holds one row per minute slot, channel key and summary type.
        /// </summary>
        public static class S_Date
        {

            public static void Create(SQLiteCommand cmd, string date)
            {
                string sql = @"
CREATE TABLE S_{0} (
    year            text(4) NOT NULL,
    month           text(2) NOT NULL,
    date            text(2) NOT NULL,
    hour            text(2) NOT NULL,
    minute          text(2) NOT NULL,
    epc_place_id    text NOT NULL,
    place_id        text NOT NULL,
    channel_type    text NOT NULL,
    summary_type    text NOT NULL,
    time_type       text NOT NULL,
    value           REAL NOT NULL DEFAULT 0,
    sum             REAL NOT NULL DEFAULT 0,
    count           REAL NOT NULL DEFAULT 0,
    max             REAL NOT NULL DEFAULT 0,
    min             REAL NOT NULL DEFAULT 0,
    ave             REAL NOT NULL DEFAULT 0,
    detail_value    text  NOT NULL DEFAULT '',
    PRIMARY KEY (year, month, date, hour, minute, epc_place_id, place_id, channel_type, summary_type)
);
CREATE INDEX IX_{0} on S_{0}(time_type);
";
                // time_type is indexed but not part of the primary key, so a day table cannot hold
                // two rows for the same slot and channel that differ only in time_type. The call
                // fails if the table already exists, because the statement has no IF NOT EXISTS.
                cmd.CommandText = string.Format(sql, date);
                cmd.ExecuteNonQuery();
            }

            /// <summary>
            /// Copies one row read from another day table. Text columns are converted with
            /// ToString, count is parsed as a decimal from its string form, and the other numeric
            /// columns pass through as the reader's objects.
            /// </summary>
            public static void Insert(SQLiteCommand cmd, System.Data.SQLite.SQLiteDataReader dr, bool isReplace)
            {
                Insert(cmd, dr["year"].ToString(), dr["month"].ToString(), dr["date"].ToString(), dr["hour"].ToString(), dr["minute"].ToString(),
                                        dr["epc_place_id"].ToString(), dr["place_id"].ToString(), dr["channel_type"].ToString(), dr["summary_type"].ToString(),
                                        dr["time_type"].ToString(), dr["sum"], dr["ave"], dr["max"], dr["min"], decimal.Parse(dr["count"].ToString()),
                                         dr["value"], dr["detail_value"].ToString(),
                                        isReplace
                                        );
            }

            /// <summary>
            /// Builds a day row from an MsData result, taking the summary type, statistics and
            /// detail text from it. Count is cast to decimal to fit the main overload.
            /// </summary>
            public static void Insert(SQLiteCommand cmd, string year, string month, string date, string hour, string minute, string epc_place_id, string place_id, string channel_type,
                                            string time_type, MsData msData, Boolean isReplace)
            {
                Insert(cmd, year, month, date, hour, minute, epc_place_id, place_id, channel_type, msData.SummaryTypeID, time_type,
                                        msData.Sum, msData.Ave, msData.Max, msData.Min, (decimal)msData.Count, msData.Value, msData.Detail_Value,
                                        isReplace
                                        );
            }

            /// <summary>
            /// Main writer for day rows. With isReplace true, any row with the same key is
            /// overwritten. With isReplace false, a plain insert is tried first; when it throws,
            /// Update merges the row with the stored one and writes the result back through this
            /// method with isReplace true.
            /// </summary>
            public static void Insert(SQLiteCommand cmd, string year, string month, string date, string hour, string minute, string epc_place_id, string place_id, string channel_type, string summary_type,
                                        string time_type, object sum, object ave, object max, object min, decimal count, object value, string detail_value, Boolean isReplace)
            {
                string sql = @"
insert {0} into S_{1}  (
    year, 
    month, 
    date, 
    hour,
    minute,
    epc_place_id, 
    place_id, 
    channel_type, 
    summary_type, 
    time_type, 
    value,
    sum,
    ave,
    max,
    min,
    count,
    detail_value
) values (
    @year,
    @month,
    @date,
    @hour,
    @minute,
    @epc_place_id,
    @place_id,
    @channel_type,
    @summary_type,
    @time_type,
    @value,
    @sum,
    @ave,
    @max,
    @min,
    @count,
    @detail_value
)
";

                // Only the conflict clause and the table suffix are formatted into the SQL text;
                // all values go through parameters.
                string upReplace = (isReplace ? " or replace " : string.Empty);

                // The table is chosen from the row's own year, month and date, so S_Date.Create
                // must already have run for that day.
                cmd.CommandText = string.Format(sql, upReplace, year + month + date);
                cmd.Parameters.AddWithValue("@year", year);
                cmd.Parameters.AddWithValue("@month", month);
                cmd.Parameters.AddWithValue("@date", date);
                cmd.Parameters.AddWithValue("@hour", hour);
                cmd.Parameters.AddWithValue("@minute", minute);
                cmd.Parameters.AddWithValue("@epc_place_id", epc_place_id);
                cmd.Parameters.AddWithValue("@place_id", place_id);
                cmd.Parameters.AddWithValue("@channel_type", channel_type);
                cmd.Parameters.AddWithValue("@summary_type", summary_type);
                cmd.Parameters.AddWithValue("@time_type", time_type);
                cmd.Parameters.AddWithValue("@sum", sum);
                cmd.Parameters.AddWithValue("@ave", ave);
                cmd.Parameters.AddWithValue("@max", max);
                cmd.Parameters.AddWithValue("@min", min);
                cmd.Parameters.AddWithValue("@count", count);
                cmd.Parameters.AddWithValue("@value", value);
                cmd.Parameters.AddWithValue("@detail_value", detail_value);
                cmd.Prepare();
                try
                {
                    cmd.ExecuteNonQuery();
                }
                catch (Exception)
                {
                    // A failure while replacing is not retried. This also keeps Update's final
                    // write from calling back into Update.
                    if (isReplace)
                    {
                        throw;
                    }
                    // Any exception from the plain insert leads here, not only a primary key
                    // conflict.
                    Update(cmd, year, month, date, hour, minute, epc_place_id, place_id, channel_type, summary_type, time_type,
                                        sum, ave, max, min, count, value, detail_value
                                        );
                }
            }

            /// <summary>
            /// 値を置き換える
            /// </summary>
            public static void Update(SQLiteCommand cmd, string year, string month, string date, string hour, string minute, string epc_place_id, string place_id, string channel_type, string summary_type,
                                        string time_type, object sum, object ave, object max, object min, decimal count, object value, string detail_value)
            {
                // Reads the stored value and detail_value for the same slot and channel, merges
                // them with the incoming values, and writes the result with insert or replace. The
                // lookup also matches time_type, which the primary key does not include. A
                // conflicting stored row with a different time_type is therefore not found, and
                // the new values replace it without merging. When no row is found at all, the
                // incoming values are written unchanged.
                string sql = @"
select 
    value, detail_value
from S_{0}
where year=@year
  and month=@month 
  and date=@date 
  and hour=@hour
  and minute=@minute
  and epc_place_id=@epc_place_id
  and place_id=@place_id 
  and channel_type=@channel_type 
  and summary_type=@summary_type 
  and time_type=@time_type 
";

                cmd.CommandText = string.Format(sql, year + month + date);
                cmd.Parameters.AddWithValue("@year", year);
                cmd.Parameters.AddWithValue("@month", month);
                cmd.Parameters.AddWithValue("@date", date);
                cmd.Parameters.AddWithValue("@hour", hour);
                cmd.Parameters.AddWithValue("@minute", minute);
                cmd.Parameters.AddWithValue("@epc_place_id", epc_place_id);
                cmd.Parameters.AddWithValue("@place_id", place_id);
                cmd.Parameters.AddWithValue("@channel_type", channel_type);
                cmd.Parameters.AddWithValue("@summary_type", summary_type);
                cmd.Parameters.AddWithValue("@time_type", time_type);

                cmd.Prepare();
                using (SQLiteDataReader dr = cmd.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        // 非時系列データの時だけ足し合わせ
                        if (string.IsNullOrEmpty(detail_value + dr["detail_value"].ToString()))
                        {
                            // Both detail strings are empty here, so these are plain values. Only
                            // summary type SUM adds the stored value to the new one; for any other
                            // summary type the incoming statistics overwrite the stored row
                            // unchanged.
                            if (summary_type == Constants.SUMMARY_TYPE_SUM)
                            {
                                // The addition uses the runtime type of the new value. The stored
                                // value is converted to the same type.
                                if (value.GetType() == typeof(float))
                                {
                                    // Example: a stored 2.5 plus a new float 1.25 gives 3.75. That
                                    // total then also becomes max, min, sum and ave, so a merged
                                    // plain row holds one combined total rather than a spread.
                                    value = (float)value + Convert.ToSingle(dr["value"]);
                                }
                                else if (value.GetType() == typeof(double))
                                {
                                    // The stored value is unboxed as double, which is the type
                                    // SQLite returns for a REAL column.
                                    value = (double)value + (double)dr["value"];
                                }
                                else
                                {
                                    // Any other type, such as decimal or an integer, is added as
                                    // decimal; the stored value is parsed from its string form.
                                    value = Convert.ToDecimal(value) + decimal.Parse(dr["value"].ToString());
                                }
                                max = value;
                                min = value;
                                sum = value;
                                ave = value;
                            }
                        }
                        else
                        {
                            // 取得値が時系列値の場合
                            DataRow dtInfo = getDataTypeInfo(channel_type);

                            // Precondition: channel_type must exist in the channel type info
                            // table, because its DECIMAL_POINT is read without a null check.
                            int decimal_point = int.Parse(dtInfo["DECIMAL_POINT"].ToString());
                            // SUM rows build the MsData with SUMMARY_INTEGRAL and other rows with
                            // an empty string. The stored detail list is added before the new one,
                            // so stored entries come first in the combined series.
                            string decrement = (summary_type == Constants.SUMMARY_TYPE_SUM ? Constants.SUMMARY_INTEGRAL : string.Empty);
                            MsData ret = new MsData(decrement, decimal_point);
                            ret.AddList(dr["detail_value"].ToString());
                            ret.AddList(detail_value);

                            // Statistics, count, value and detail text are all taken from the
                            // recomputed series, so the merged row reflects both lists.
                            sum = ret.Sum;
                            ave = ret.Ave;
                            max = ret.Max;
                            min = ret.Min;
                            count = (decimal)ret.Count;
                            value = ret.Value;
                            detail_value = ret.Detail_Value;
                        }


                    }
                }

                // insertで置き換えられるのでここから処理は行わない
                Insert(cmd, year, month, date, hour, minute, epc_place_id, place_id, channel_type, summary_type,
                                        time_type, sum, ave, max, min, count, value, detail_value,
                                        true);

            }

        }

        /// <summary>
        /// 年サマリーテーブルの操作
        /// </summary>
        public static class S_Year
        {
            /// <summary>
            /// Creates the year table, named S_ plus a four-character year, with one row per day,
            /// channel key and summary type. It has no hour, minute, time_type or detail columns.
            /// The call fails if the table already exists.
            /// </summary>
            public static void Create(SQLiteCommand cmd, string year)
            {

                string sql = string.Empty;

                sql = @"
CREATE TABLE S_{0} (
    year            text(4) NOT NULL,
    month           text(2) NOT NULL,
    date            text(2) NOT NULL,
    epc_place_id    text NOT NULL,
    place_id        text NOT NULL,
    channel_type    text NOT NULL,
    summary_type    text NOT NULL,
    value           REAL NOT NULL DEFAULT 0,
    sum             REAL NOT NULL DEFAULT 0,
    count           REAL NOT NULL DEFAULT 0,
    max             REAL NOT NULL DEFAULT 0,
    min             REAL NOT NULL DEFAULT 0,
    ave             REAL NOT NULL DEFAULT 0,
    PRIMARY KEY (year, month, date, epc_place_id, place_id, channel_type, summary_type)
)
";

                cmd.CommandText = string.Format(sql, year);
                cmd.ExecuteNonQuery();
            }

            public static void MakeYearSummary(SQLiteCommand cmd, string date)
            {
                // The first four characters of the day suffix select the year table. date must
                // therefore be the year-month-date suffix of an existing day table, such as a
                // TableName from GetDateTableList.
                string year = date.Substring(0, 4);

                string sql = string.Empty;
                sql = @"
insert or replace into S_{0} (
    year, 
    month, 
    date, 
    epc_place_id, 
    place_id, 
    channel_type, 
    summary_type, 
    Value,
    Sum,
    Count,
    Max,
    Min,
    Ave
) select  
    S.year, 
    S.month, 
    S.date, 
    S.epc_place_id, 
    S.place_id, 
    S.channel_type, 
    S.summary_type, 
    CASE S.summary_type
	    when '1' then  SUM(S.value)
	    else sum(S.sum) / sum(S.count) 
    END AS Value,
    sum(S.sum) AS Sum,
    sum(S.count) As Count,
    max(S.max) As Max,
    min(S.min) As Min,
    sum(S.sum) / sum(S.count)  AS Ave
FROM S_{1} As S , T_Channel As C, T_Datatype As D
WHERE S.epc_place_id = C.epc_place_id
  AND S.place_id = C.place_id
  AND S.channel_type = C.channel_type
  AND C.data_type_id = D.data_type_id
Group by     
    S.year, S.month, S.date, S.epc_place_id,  S.place_id, S.channel_type, S.summary_type
";
                // Rolls the day table up into one row per day and channel key, replacing any
                // earlier summary of that day. Rows whose summary_type is '1' get the plain total
                // of value; all others get sum divided by count. Example: slots with sum 10, count
                // 2 and sum 20, count 3 give Sum 30, Count 5, and Value and Ave 6. The inner joins
                // drop day rows whose channel is missing from T_Channel or whose data_type_id is
                // missing from T_Datatype.
                cmd.CommandText = string.Format(sql, year, date);
                cmd.ExecuteNonQuery();

            }

        }

        /// <summary>
        /// Key-value settings stored in T_Property, one row per tag.
        /// </summary>
        public static class T_Property
        {
            /// <summary>
            /// Each member's name, from ToString, is the text stored in the tag column, so renaming
            /// a member leaves rows written under the old name unreachable.
            /// </summary>
            public enum tags
            {
                start,
                end,
                save_state,
                data_version,
                datakind_num,
            }

            /// <summary>
            /// Convenience overload that runs the insert on a short-lived command created from the
            /// connection.
            /// </summary>
            public static void Insert(SQLiteConnection cnn, tags tag, string value)
            {
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    Insert(cmd, tag, value);
                }
            }
            public static void Insert(SQLiteCommand cmd, tags tag, string value)
            {
                // insert or replace keeps one value per tag: writing a tag again overwrites its
                // previous value.
                cmd.CommandText = @"
insert or replace into T_Property (
    tag, 
    value 
) values (
    @tag,
    @value
)
";

                cmd.Parameters.AddWithValue("@tag", tag.ToString());
                cmd.Parameters.AddWithValue("@value", value);
                cmd.Prepare();
                cmd.ExecuteNonQuery();
            }

            public static String GetValue(SQLiteConnection cnn, tags tag)
            {
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    return GetValue(cmd, tag);
                }
            }
            /// <summary>
            /// Returns the stored text for the tag, or an empty string when the tag has no row. A
            /// closed connection is opened for the read and closed again in finally only if it was
            /// closed on entry, so a connection the caller already opened stays open.
            /// </summary>
            public static String GetValue(SQLiteCommand cmd, tags tag)
            {
                cmd.CommandText = @"
select 	
    value 
from T_Property
where
    tag = @tag
";

                cmd.Parameters.AddWithValue("@tag", tag.ToString());

                // データベースがオープンしているか
                ConnectionState stateConn = cmd.Connection.State;
                try
                {
                    if (cmd.Connection.State == ConnectionState.Closed)
                    {
                        cmd.Connection.Open();
                    }

                    using (SQLiteDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            return dr["value"].ToString();
                        }
                    }

                }
                finally
                {
                    if (stateConn == ConnectionState.Closed)
                    {
                        cmd.Connection.Close();
                    }
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Maintains the channel list T_Channel, keyed by epc_place_id, place_id and channel_type,
        /// with labels and settings taken from the channel type info table.
        /// </summary>
        public static class T_Channel
        {
            /// <summary>
            /// Builds T_Channel from the distinct channel keys in T_Tables, so T_Tables.MakeTable
            /// must have run first. Keys whose channel type has no info row are skipped. Any insert
            /// error, such as a key already in T_Channel, is swallowed so the loop goes on, and the
            /// surviving inserts commit together at the end.
            /// </summary>
            public static void MakeChannel(SQLiteConnection cnn)
            {
                using (SQLiteTransaction trans = cnn.BeginTransaction())
                {

                    using (SQLiteCommand cmd = cnn.CreateCommand())
                    {
                        string sql = @"
select     
    epc_place_id,
    place_id,
    channel_type,
    channel_type as channel_user_label   
from T_Tables
group by epc_place_id, place_id, channel_type;
";
                        cmd.CommandText = sql;

                        using (SQLiteDataReader dr = cmd.ExecuteReader())
                        {
                            using (SQLiteCommand _cmd = cnn.CreateCommand())
                            {
                                while (dr.Read())
                                {
                                    sql = @"
insert into T_Channel (
    epc_place_id, 
    place_id, 
    channel_type,
    channel_label,
    channel_user_label,
    data_type_id,
    exchange_rate,
    summary_type,
    channel_id
) values (
    @epc_place_id, 
    @place_id, 
    @channel_type,
    @channel_label,
    @channel_user_label,
    @data_type_id,
    @exchange_rate,
    @summary_type,
    @channel_id
)
";
                                    _cmd.CommandText = sql;

                                    DataRow dtInfo = getDataTypeInfo(dr["channel_type"].ToString());
                                    if (dtInfo == null)
                                    {
                                        continue;
                                    }

                                    _cmd.Parameters.AddWithValue("@epc_place_id", dr["epc_place_id"].ToString());
                                    _cmd.Parameters.AddWithValue("@place_id", dr["place_id"].ToString());
                                    _cmd.Parameters.AddWithValue("@channel_type", dr["channel_type"].ToString());
                                    // The info table's label fills both channel_label and
                                    // channel_user_label, so a new channel starts with its user
                                    // label equal to the default label; exchange_rate starts at
                                    // 1.0 for every channel.
                                    _cmd.Parameters.AddWithValue("@channel_label", dtInfo[MyFileIO.Definition.CHANNEL_TYPE_LABEL].ToString());
                                    _cmd.Parameters.AddWithValue("@channel_user_label", dtInfo[MyFileIO.Definition.CHANNEL_TYPE_LABEL].ToString());
                                    _cmd.Parameters.AddWithValue("@data_type_id", dtInfo["DATA_TYPE_ID"].ToString());
                                    _cmd.Parameters.AddWithValue("@exchange_rate", 1.0);
                                    _cmd.Parameters.AddWithValue("@summary_type", dtInfo["SUMMARY_TYPE"].ToString());
                                    // channel_id comes from the info row's SENSOR_CHANNEL_NO
                                    // column, not from the channel key.
                                    _cmd.Parameters.AddWithValue("@channel_id", dtInfo["SENSOR_CHANNEL_NO"].ToString());

                                    _cmd.Prepare();
                                    try
                                    {
                                        _cmd.ExecuteNonQuery();
                                    }
                                    catch (Exception)
                                    {
                                    }
                                }
                            }
                        }
                        trans.Commit();
                    }
                }
            }

            /// <summary>
            /// Deletes every row of T_Channel and rebuilds it from T_Tables, so user labels and
            /// exchange rates written through Update are lost. Each step runs in its own
            /// transaction, so a failure inside MakeChannel leaves the table empty.
            /// </summary>
            public static void Init(SQLiteConnection cnn)
            {
                // T_Channel を削除する
                Delete(cnn, "");

                // MS,Tテーブルからチャンネル一覧を作成
                // 見つかったのチャンネルのみ T_Channel へ追加
                MakeChannel(cnn);
            }

            /// <summary>
            /// The filter is appended as raw SQL after where; an empty or null filter returns every
            /// row.
            /// </summary>
            public static DataTable Select(SQLiteConnection cnn, string arg_filter)
            {
                string sql = @"
select *
from T_Channel
 {0}
";

                string where = (string.IsNullOrEmpty(arg_filter) ? "" : "where " + arg_filter);
                sql = string.Format(sql, where);

                DataTable retTable = new DataTable();

                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    cmd.CommandText = sql;
                    SQLiteDataReader sdr = cmd.ExecuteReader();

                    retTable.Load(sdr);
                    retTable.TableName = "T_Channel";

                }
                return retTable;
            }


            /// <summary>
            /// An empty or null filter deletes every row. The delete runs in its own transaction
            /// and commits at once.
            /// </summary>
            public static void Delete(SQLiteConnection cnn, string arg_filter)
            {

                using (SQLiteTransaction trans = cnn.BeginTransaction())
                {

                    using (SQLiteCommand cmd = cnn.CreateCommand())
                    {


                        string sql = @"
delete from T_Channel {0}
";

                        string where = (string.IsNullOrEmpty(arg_filter) ? "" : "where " + arg_filter);
                        sql = string.Format(sql, where);
                        cmd.CommandText = sql;

                        cmd.Prepare();
                        cmd.ExecuteNonQuery();

                    }
                    trans.Commit();
                }

            }

            /// <summary>
            /// Writes each DataRow's settings back to the T_Channel row with the same three-part
            /// key, all in one transaction. A key that is not in T_Channel changes nothing, because
            /// this only updates and never inserts. Every parameter is typed as String, including
            /// exchange_rate. A DataRow missing one of the columns throws before Commit, so all
            /// rows roll back.
            /// </summary>
            public static void Update(SQLiteConnection cnn, DataTable table)
            {

                string sql = @"
update T_Channel
set
    channel_label = @channel_label,
    channel_user_label = @channel_user_label,
    data_type_id = @data_type_id,
    exchange_rate = @exchange_rate,
    summary_type = @summary_type,
    channel_id = @channel_id
where
    epc_place_id = @epc_place_id and 
    place_id = @place_id and
    channel_type = @channel_type
";

                using (SQLiteTransaction trans = cnn.BeginTransaction())
                {

                    foreach (DataRow dr in table.Rows)
                    {
                        using (SQLiteCommand _cmd = cnn.CreateCommand())
                        {

                            _cmd.CommandText = sql;

                            _cmd.Parameters.Add("@channel_label", DbType.String);
                            _cmd.Parameters.Add("@channel_user_label", DbType.String);
                            _cmd.Parameters.Add("@data_type_id", DbType.String);
                            _cmd.Parameters.Add("@exchange_rate", DbType.String);
                            _cmd.Parameters.Add("@summary_type", DbType.String);
                            _cmd.Parameters.Add("@channel_id", DbType.String);
                            _cmd.Parameters.Add("@epc_place_id", DbType.String);
                            _cmd.Parameters.Add("@place_id", DbType.String);
                            _cmd.Parameters.Add("@channel_type", DbType.String);

                            _cmd.Parameters["@channel_label"].Value = dr["channel_label"];
                            _cmd.Parameters["@channel_user_label"].Value = dr["channel_user_label"];
                            _cmd.Parameters["@data_type_id"].Value = dr["data_type_id"];
                            _cmd.Parameters["@exchange_rate"].Value = dr["exchange_rate"];
                            _cmd.Parameters["@summary_type"].Value = dr["summary_type"];
                            _cmd.Parameters["@channel_id"].Value = dr["channel_id"];
                            _cmd.Parameters["@epc_place_id"].Value = dr["epc_place_id"];
                            _cmd.Parameters["@place_id"].Value = dr["place_id"];
                            _cmd.Parameters["@channel_type"].Value = dr["channel_type"];

                            _cmd.Prepare();
                            _cmd.ExecuteNonQuery();

                        }

                    }
                    trans.Commit();

                }


            }



        }
        /// <summary>
        /// Maintains T_Datatype, the table that MakeYearSummary joins against. Its channel_column
        /// holds either sum or ave.
        /// </summary>
        public static class T_Datatype
        {

            /// <summary>
            /// Creates T_Datatype and fills it from the channel type info table in a single
            /// transaction, so if the creation or any insert fails, nothing is kept. The table must
            /// not exist yet.
            /// </summary>
            public static void Create(SQLiteConnection cnn)
            {
                using (SQLiteTransaction trans = cnn.BeginTransaction())
                {
                    using (SQLiteCommand cmd = cnn.CreateCommand())
                    {
                        string sql = @"
CREATE TABLE T_Datatype (
    data_type_id        text NOT NULL,
    data_type_label     text NOT NULL,
    modify_flag         text(1) NOT NULL DEFAULT '1',
    energy_flag         text NOT NULL DEFAULT '0',
    channel_column      text NOT NULL DEFAULT 'ave',
    view_order          integer NOT NULL,
    unit                text NOT NULL DEFAULT '',
    logarithmic_flag    text NOT NULL DEFAULT '0',
    decimal_point       integer NOT NULL DEFAULT 0,
    PRIMARY KEY (data_type_id)
)
";
                        cmd.CommandText = sql;
                        cmd.ExecuteNonQuery();

                        sql = @"
insert or replace into T_Datatype (
    data_type_id,
    data_type_label,
    modify_flag,
    energy_flag,
    channel_column,
    view_order,
    unit,
    logarithmic_flag,
    decimal_point
) values (
    @data_type_id,
    @data_type_label,
    @modify_flag,
    @energy_flag,
    @channel_column,
    @view_order,
    @unit,
    @logarithmic_flag,
    @decimal_point
)
";


                        // The insert command is prepared once and then executed once per data
                        // type.
                        cmd.CommandText = sql;
                        cmd.Prepare();

                        List<string> dtCtrl = new List<string>();
                        // INFOテーブルから作成
                        foreach (DataRow dr in Constants.CHANNEL_TYPE_INFO_DT.Rows)
                        {
                            // バーチャルチャンネルはスルー
                            if (dr["IS_VIRTUAL"].ToString() == Constants.IS_VIRTUAL_OFF)
                            {
                                // Only non-virtual rows are used. When several rows share a
                                // DATA_TYPE_ID, the first one in table order sets the label,
                                // flags, unit and decimal places; dtCtrl records the ids already
                                // written.
                                string data_type_id = dr["DATA_TYPE_ID"].ToString();

                                if (!dtCtrl.Contains(data_type_id))
                                {

                                    // 重複チェック
                                    dtCtrl.Add(data_type_id);

                                    cmd.Parameters.AddWithValue("@data_type_id", data_type_id);
                                    cmd.Parameters.AddWithValue("@data_type_label", dr[MyFileIO.Definition.DATA_TYPE_LABEL]);
                                    // modify_flag is written as 0 for every row built here, not
                                    // the column default of 1 used when an insert leaves it out.
                                    cmd.Parameters.AddWithValue("@modify_flag", "0");
                                    cmd.Parameters.AddWithValue("@energy_flag", dr["IS_ENERGY"]);
                                    // 積算なら値は sum、それ以外の瞬時値の扱いは ave
                                    string channel_column = (dr["SUMMARY_TYPE"].ToString() == Constants.SUMMARY_INTEGRAL ? "sum" : "ave");
                                    // Example: a row whose SUMMARY_TYPE equals SUMMARY_INTEGRAL
                                    // gets channel_column sum; any other summary type gets ave.
                                    cmd.Parameters.AddWithValue("@channel_column", channel_column);
                                    cmd.Parameters.AddWithValue("@view_order", dr["DATA_TYPE_VIEW_ORDER"]);
                                    cmd.Parameters.AddWithValue("@unit", dr[MyFileIO.Definition.UNIT]);
                                    cmd.Parameters.AddWithValue("@logarithmic_flag", dr["IS_LOGARITHMIC"]);
                                    cmd.Parameters.AddWithValue("@decimal_point", dr["DECIMAL_POINT"]);
                                    cmd.ExecuteNonQuery();
                                }

                            }
                        }
                    }

                    trans.Commit();
                }
            }

            /// <summary>
            /// An empty or null filter deletes every row. No transaction is opened here, so the
            /// delete runs within whatever transaction the caller holds on the connection.
            /// </summary>
            public static void Delete(SQLiteConnection cnn, string arg_filter)
            {
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {


                    string sql = @"
delete from T_Datatype {0}
";

                    string where = (string.IsNullOrEmpty(arg_filter) ? "" : "where " + arg_filter);
                    sql = string.Format(sql, where);
                    cmd.CommandText = sql;

                    cmd.Prepare();
                    cmd.ExecuteNonQuery();

                }
            }

            /// <summary>
            /// Same filter rules as T_Channel.Select, but the rows come back ordered by view_order.
            /// </summary>
            public static DataTable Select(SQLiteConnection cnn, string arg_filter)
            {
                string sql = @"
select *
from T_Datatype
 {0}
order by view_order
";

                string where = (string.IsNullOrEmpty(arg_filter) ? "" : "where " + arg_filter);
                sql = string.Format(sql, where);

                DataTable retTable = new DataTable();

                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    cmd.CommandText = sql;
                    SQLiteDataReader sdr = cmd.ExecuteReader();

                    retTable.Load(sdr);
                    retTable.TableName = "T_Datatype";
                }
                return retTable;
            }


            /// <summary>
            /// Replaces the whole table with the rows of the given DataTable. Neither step opens a
            /// transaction, so if an insert fails, the deletion and any rows already inserted stay
            /// unless the caller wraps the call in its own transaction.
            /// </summary>
            public static void Replace(SQLiteConnection cnn, DataTable table)
            {
                Delete(cnn, "");
                InsertAll(cnn, table);
            }

            /// <summary>
            /// Inserts rows in table order; an empty table inserts nothing.
            /// </summary>
            public static void InsertAll(SQLiteConnection cnn, DataTable table)
            {
                foreach (DataRow dr in table.Rows)
                {
                    Insert(cnn, dr);
                }
            }
            /// <summary>
            /// Plain insert of one DataRow, so a data_type_id already in the table makes it throw.
            /// view_order and decimal_point are typed Int32 and the other columns String. The
            /// DataRow must have a column for each of the nine names.
            /// </summary>
            public static void Insert(SQLiteConnection cnn, DataRow dr)
            {
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    string sql = @"
insert into T_Datatype (
    data_type_id     
,   data_type_label  
,   modify_flag      
,   energy_flag      
,   channel_column   
,   view_order       
,   unit             
,   logarithmic_flag 
,   decimal_point
) values (
    @data_type_id     
,   @data_type_label  
,   @modify_flag      
,   @energy_flag      
,   @channel_column   
,   @view_order       
,   @unit             
,   @logarithmic_flag 
,   @decimal_point
)
";

                    cmd.CommandText = sql;

                    cmd.Parameters.Add("@data_type_id", DbType.String);
                    cmd.Parameters.Add("@data_type_label", DbType.String);
                    cmd.Parameters.Add("@modify_flag", DbType.String);
                    cmd.Parameters.Add("@energy_flag", DbType.String);
                    cmd.Parameters.Add("@channel_column", DbType.String);
                    cmd.Parameters.Add("@view_order", DbType.Int32);
                    cmd.Parameters.Add("@unit", DbType.String);
                    cmd.Parameters.Add("@logarithmic_flag", DbType.String);
                    cmd.Parameters.Add("@decimal_point", DbType.Int32);

                    cmd.Parameters["@data_type_id"].Value = dr["data_type_id"];
                    cmd.Parameters["@data_type_label"].Value = dr["data_type_label"];
                    cmd.Parameters["@modify_flag"].Value = dr["modify_flag"];
                    cmd.Parameters["@energy_flag"].Value = dr["energy_flag"];
                    cmd.Parameters["@channel_column"].Value = dr["channel_column"];
                    cmd.Parameters["@view_order"].Value = dr["view_order"];
                    cmd.Parameters["@unit"].Value = dr["unit"];
                    cmd.Parameters["@logarithmic_flag"].Value = dr["logarithmic_flag"];
                    cmd.Parameters["@decimal_point"].Value = dr["decimal_point"];

                    cmd.Prepare();
                    cmd.ExecuteNonQuery();

                }

            }
        }

    }
}
