/*
 * Merges several SQLite data files into one work database and then, unless the run is cancelled or
 * no file could be read, copies that work database over the current one. For each source file, the
 * earliest start and latest end properties are kept. Every per-day table listed in the file's
 * T_Tables is created in the work database and filled row by row, with old-format sources getting
 * fixed derived columns. After all sources are read, the table list, channel table, per-year
 * summary tables and start/end properties are built from the collected names, and empty detail
 * values are filled. A caller-supplied progress watcher is polled for cancellation throughout and
 * advanced once per copied day.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Data.SQLite;

using MyFileIO.Exceptions;

using Util;
using EnergyViewer.Properties;

namespace EnergyViewer.Common
{
    public class XDBMarge
    {
        #region フィールド
        /// <summary>
        /// Source database paths given to the constructor; both ProgressMaximumValue and every
        /// merge read them.
        /// </summary>
        string[] _fileNames;
        /// <summary>
        /// 統合できたDBの数
        /// </summary>
        int _margedFileCount;
        /// <summary>
        /// 日付テーブル名
        /// </summary>
        List<string> _dateTableNames = new List<string>();
        /// <summary>
        /// 年テーブル名
        /// </summary>
        List<string> _yearTableNames = new List<string>();

        /// <summary>
        /// 進捗管理
        /// </summary>
        ProgressWatcher _progressWatcher;

        /// <summary>
        /// 進捗バーに使用する値の最大値
        /// </summary>
        int _progressMaximumValue = 0;
        #endregion

        #region プロパティ
        /// <summary>
        /// 進捗バーに使用する値の最大値を取得する
        /// </summary>
        public int ProgressMaximumValue
        {
            get
            {
                // The total is cached after the first non-zero result, and StartMarge resets it to
                // zero so the next read counts again; a total of zero is never cached, so each
                // read repeats the count.
                if (_progressMaximumValue > 0) { return _progressMaximumValue; }

                foreach (string fileName in _fileNames)
                {
                    try
                    {
                        using (var cnn = new SQLiteConnection("Data Source=" + fileName))
                        {
                            cnn.Open();
                            using (var cmd = cnn.CreateCommand())
                            {
                                // Counts the distinct (year, month, date) groups, which matches
                                // the number of Progress calls CopyDateTable makes for this file.
                                // For example, files holding 30 and 31 days give a maximum of 61.
                                cmd.CommandText = @"
select 
    count(*) As count
from (
    select *
    from T_Tables
    group by year, month, date
)
";

                                using (var reader = cmd.ExecuteReader())
                                {
                                    if (reader.Read())
                                    {
                                        _progressMaximumValue +=
                                            int.Parse(reader["count"].ToString());
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception)
                    {
                        // A file that cannot be opened or counted is only logged and adds nothing
                        // to the total; it is not recorded in ErrFiles here.
                        Logger.ForDebug.Write(LogLevel.Debug, Application.ProductName, "FILE:{0}", fileName);
                    }
                }

                return _progressMaximumValue;
            }
        }

        /// <summary>
        /// 読めなかったファイル一覧
        /// </summary>
        List<string> _errFile = new List<string>();
        public List<string> ErrFiles
        {
            get { return _errFile; }
        }
        #endregion

        #region 公開メソッド
        /// <summary>
        /// T_TablesテーブルのyearなどのカラムはINTEGER型なので、
        /// RDMStdに合わせ、整合を取る為のマージ用DLLを作成する。
        /// </summary>
        /// <param name="fileNames"></param>
        public XDBMarge(string[] fileNames)
        {
            _fileNames = fileNames;
        }

        /// <summary>
        /// 統合済みである場合に利用される
        /// </summary>
        public bool ExistMargeRecord
        {
            get
            {
                return (_margedFileCount > 0);
            }
        }

        /// <summary>
        /// Earliest start and latest end across the merged sources, written to the work database's
        /// property table; they stay set on the instance after a merge ends.
        /// </summary>
        string _startDateTime = String.Empty;
        string _endDateTime = String.Empty;

        /// <summary>
        /// マージ処理を開始する
        /// </summary>
        /// <param name="progressWatcher">進捗管理クラス</param>
        public void StartMarge(ProgressWatcher progressWatcher)
        {
            // StartMargeImp reads _progressWatcher without a null check, so a watcher must be
            // passed. The finally clears the watcher and the cached maximum even when the merge
            // throws.
            try
            {
                this._progressWatcher = progressWatcher;
                this.StartMargeImp();
            }
            finally
            {
                this._progressWatcher = null;
                this._progressMaximumValue = 0;
            }
        }

        void StartMargeImp()
        {
            // The date and year table name lists are cleared here, so reusing the instance
            // starts the next merge with no old names.
            _dateTableNames.Clear();
            _yearTableNames.Clear();
            _errFile = new List<string>();
            _margedFileCount = 0;
            // The work database is created first and every table is built in it; the current
            // database is touched only by the final copy.
            XDBFileUtil.CreateDB(XDBFileUtil.WorkDB);

            using (var cnnWork = new SQLiteConnection("Data Source=" + XDBFileUtil.WorkDB))
            {
                cnnWork.Open();

                XDBFileUtil.T_Datatype.Create(cnnWork);

                foreach (string fileName in _fileNames)
                {
                    // Cancelling between sources returns at once, skipping the summary steps and
                    // the final copy.
                    if (_progressWatcher.IsCanceled) { return; }
                    
                    try
                    {
                        using (var cnnSrc = new SQLiteConnection("Data Source=" + fileName))
                        {
                            cnnSrc.Open();

                            // Whether this source uses the older column layout decides which
                            // select SelectInsertDataTable runs.
                            var oldFlag = XDBMigration.NeedForMigration(fileName);

                            keepStartEndTime(cnnSrc);

                            CopyDateTable(cnnWork, cnnSrc, oldFlag);

                            _margedFileCount++;
                        }
                    }
                    catch (Exception)
                    {
                        // A source that throws is listed in ErrFiles and not counted as merged,
                        // and the loop moves on to the next file. Its day-table rows are rolled
                        // back with its uncommitted transaction.
                        _errFile.Add(fileName);
                        Logger.ForDebug.Write(LogLevel.Debug, Application.ProductName, "FILE:{0}", fileName);
                    }
                }

                if (_progressWatcher.IsCanceled) { return; }
                // T_Tables is built from the day-table names committed across all sources.
                // updateAllDetailValue later reads that list back, so this step must come before
                // it.
                XDBFileUtil.T_Tables.MakeTable(cnnWork, this._dateTableNames);

                if (_progressWatcher.IsCanceled) { return; }
                XDBFileUtil.T_Channel.MakeChannel(cnnWork);

                this.makeYearTable(cnnWork);
                this.makePropertyTable(cnnWork);

                this.updateAllDetailValue(cnnWork);
            }
            // When no source merged, the run is marked cancelled so the caller sees it as not
            // done, and nothing is copied.
            if (_margedFileCount == 0)
            {
                _progressWatcher.IsCanceled = true; return;
            }
            if (_progressWatcher.IsCanceled) { return; }
            XDBFileUtil.CopyDB(XDBFileUtil.WorkDB, XDBFileUtil.CurrentDB);
        }

        void updateAllDetailValue(SQLiteConnection cnnWork)
        {
            var dtTable = XDBFileUtil.T_Tables.GetDateTableList(cnnWork);

            // For a row with an empty detail_value, builds a one-entry JSON object from value; for
            // example, value 12.5 gives {"00.000":12.5}. The doubled braces are escapes for
            // string.Format, and {0} is the day table name. Old-format rows are inserted with ''
            // and so get filled here.
            string sql = @"
UPDATE S_{0} SET detail_value = '{{""00.000"":' || value || '}}'
WHERE detail_value = ''
";
            using (SQLiteCommand cmd = cnnWork.CreateCommand())
            {
                foreach (DataRow dr in dtTable.Rows)
                {
                    if (_progressWatcher.IsCanceled) { return; }
                    cmd.CommandText = string.Format(sql, dr["tableName".ToString()]);
                    cmd.Prepare();
                    cmd.ExecuteNonQuery();
                }
            }
        }
        #endregion

        #region 内部実装
        void keepStartEndTime(SQLiteConnection cnnSrc)
        {
            // The first source sets both bounds, and later sources only widen them. Values are
            // compared as text, not as parsed dates.
            if (String.IsNullOrEmpty(_startDateTime))
            {
                _startDateTime = XDBFileUtil.T_Property.GetValue(
                    cnnSrc, XDBFileUtil.T_Property.tags.start);
                _endDateTime = XDBFileUtil.T_Property.GetValue(
                    cnnSrc, XDBFileUtil.T_Property.tags.end);
            }
            else
            {
                string startDate = XDBFileUtil.T_Property.GetValue(
                    cnnSrc, XDBFileUtil.T_Property.tags.start);
                if (String.Compare(startDate, _startDateTime) < 0) { 
                    _startDateTime = startDate; 
                }

                string endDate = XDBFileUtil.T_Property.GetValue(
                    cnnSrc, XDBFileUtil.T_Property.tags.end);
                if (String.Compare(endDate, _endDateTime) > 0)
                {
                    _endDateTime = endDate;
                }
            }
        }

        /// <summary>
        /// 年テーブルの作成
        /// </summary>
        /// <param name="cnn"></param>
        void makeYearTable(SQLiteConnection cnn)
        {
            using (var trans = cnn.BeginTransaction())
            {
                using (var cmd = cnn.CreateCommand())
                {
                    // Cancelling stops adding summaries but still commits the years done so far.
                    foreach (string tableName in _dateTableNames) 
                    {
                        if (_progressWatcher.IsCanceled) { break; }
                        this.createYearTable(cmd, tableName);
                    }
                    trans.Commit();
                }
            }
        }

        /// <summary>
        /// 年テーブルを作成する
        /// </summary>
        /// <param name="cmd"></param>
        /// <param name="table"></param>
        void createYearTable(SQLiteCommand cmd, string table)
        {
            // The year is the first four characters of the day table name, so each year table is
            // created once and each day is summarised into its year. For example, table "20131120"
            // goes into year "2013".
            string year = table.Substring(0, 4);
            if (_yearTableNames.Contains(year) == false)
            {
                _yearTableNames.Add(year);
                XDBFileUtil.S_Year.Create(cmd, year);
            }
            XDBFileUtil.S_Year.MakeYearSummary(cmd, table);
        }

        /// <summary>
        /// プロパティの挿入
        /// </summary>
        /// <param name="cnn"></param>
        void makePropertyTable(SQLiteConnection cnn)
        {
            if (_progressWatcher.IsCanceled) { return; }

            using (var trans = cnn.BeginTransaction())
            {
                using (var cmd = cnn.CreateCommand())
                {
                    XDBFileUtil.T_Property.Insert(cmd,
                        XDBFileUtil.T_Property.tags.start, _startDateTime);
                    XDBFileUtil.T_Property.Insert(cmd,
                        XDBFileUtil.T_Property.tags.end, _endDateTime);
                    trans.Commit();
                }
            }
        }

        /// <summary>
        /// 日付テーブルをInsertする
        /// </summary>
        /// <param name="cnnWork"></param>
        /// <param name="cnnSrc"></param>
        /// <param name="oldFlag">指定された古い書式を取り込むかどうか</param>
        void CopyDateTable(SQLiteConnection cnnWork, SQLiteConnection cnnSrc, bool oldFlag)
        {
            using (var cmdSrc = cnnSrc.CreateCommand())
            {
                // Returns one sorted row per day present in the source. Each row becomes a day
                // table named by joining year, month and date with no separator; for example,
                // 2013, 11, 20 gives "20131120".
                string sqlSrc = @"
select     
year,
month,
date
from T_Tables
group by year, month, date
order by year, month, date
";
                cmdSrc.CommandText = sqlSrc;

                // Day tables made for this source are recorded only once its transaction commits:
                // a failed source rolls them back, and must leave no name behind.
                var newTableNames = new List<string>();
                using (var reader = cmdSrc.ExecuteReader())
                {
                    // The reader and the transaction are on separate connections, so the source
                    // can be read while the work database is written.
                    using (var trans = cnnWork.BeginTransaction())
                    {
                        using (var cmdWork = cnnWork.CreateCommand())
                        {
                            while (reader.Read())
                            {
                                // Returning here disposes the transaction uncommitted, so this
                                // source's rows are rolled back and no new names are recorded.
                                if (_progressWatcher.IsCanceled) { return; }

                                string tableName =
                                    reader["year"].ToString() +
                                    reader["month"].ToString() +
                                    reader["date"].ToString();

                                // A day already created by an earlier source is not created again,
                                // and its rows are appended to the existing table.
                                if (_dateTableNames.Contains(tableName) == false && newTableNames.Contains(tableName) == false)
                                {
                                    newTableNames.Add(tableName);
                                    XDBFileUtil.S_Date.Create(cmdWork, tableName);
                                }

                                // Rows are copied for every day, whether its table is new or
                                // already existed.
                                SelectInsertDataTable(cmdWork, cnnSrc, tableName, oldFlag);

                                _progressWatcher.Progress();
                            }
                            
                            trans.Commit();
                            _dateTableNames.AddRange(newTableNames);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Selectしてインサートする。
        /// 追加するカラムは固定固定値で追加する。
        /// </summary>
        /// <param name="cmdWork">Work.dbのcommand</param>
        /// <param name="cnnSrc">各*.xdbに対応するconnection</param>
        /// <param name="date"></param>
        /// <param name="oldFlag">指定された古い書式を取り込むかどうか</param>
        void SelectInsertDataTable(
            SQLiteCommand cmdWork, SQLiteConnection cnnSrc, string date, bool oldFlag)
        {
            using (var cmdSrc = cnnSrc.CreateCommand())
            {
                string sqlSrc;
                if (oldFlag)
                {
                    // Old-format tables have no aggregate columns, so sum, ave, max and min all
                    // take value, count is 1, and detail_value is left empty for
                    // updateAllDetailValue to fill.
                    sqlSrc = @"
select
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
    value As sum,
    value As ave,
    value As max,
    value As min,
    1     As count,
    ''    As detail_value
from S_{0}
order by year, month, date, hour, minute, epc_place_id, place_id, channel_type, summary_type
";
                }
                else
                {
                    sqlSrc = @"
select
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
from S_{0}
order by year, month, date, hour, minute, epc_place_id, place_id, channel_type, summary_type
";
                }
                cmdSrc.CommandText = string.Format(sqlSrc, date);

                using (var reader = cmdSrc.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        if (_progressWatcher.IsCanceled) { return; }
                        // Cancelling here lets CopyDateTable's loop return at its next check
                        // without committing.
                        XDBFileUtil.S_Date.Insert(cmdWork, reader, false);
                    }
                }
            }
        }
        #endregion
    }
}
