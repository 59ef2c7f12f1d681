/*
 * Lets the user pick folders of measurement CSV files and then builds a summary database from
 * them. When the form is shown, a worker thread walks the target folder tree and parses each CSV
 * through EquoPfFileIF. It copies the usable files into the SDbackup work folder under running
 * numbers, and fills _summaryDT (one grid row per kiki value and folder) and _selectChannelIn (one
 * row per kiki, channel and SelectKey). The Exec button narrows _selectChannelIn to the checked
 * rows, shows SelectChannelDialog, counts the files to read and closes with OK. StartSummary must
 * then run while the backup copies still exist: it reads them again, groups values per minute into
 * date tables, builds year and property tables in a work database, and copies that database to the
 * current one only when records exist and nothing was canceled.
 */
using System;
using System.IO;
using System.Data;
using System.Data.SQLite;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Globalization;

using EnergyViewer.Common;
using EnergyViewer.Properties;

using MyFileIO;
using MyFileIO.Exceptions;

using Util;

namespace EnergyViewer.Forms
{
    /// <summary>
    /// サマリー対象の選択
    /// </summary>
    public partial class SummaryDialog : Form
    {
        #region 列挙型の定義
        /// <summary>
        /// 集計対象部テーブルの列インデックス
        /// </summary>
        private enum BarColumns
        {
            /// <summary>
            /// チェック
            /// </summary>
            Check = 0,
            /// <summary>
            /// 機器名
            /// </summary>
            Kiki,
            /// <summary>
            /// FID
            /// </summary>
            Number,
            /// <summary>
            /// 開始日時(View用)
            /// </summary>
            StartTimeView,
            /// <summary>
            /// 終了日時(View用)
            /// </summary>
            EndTimeView,
            /// <summary>
            /// 開始日時(判定用)
            /// </summary>
            StartTime,
            /// <summary>
            /// 終了日時(判定用)
            /// </summary>
            EndTime,
            /// <summary>
            /// パス
            /// </summary>
            Path,
            /// <summary>
            /// 機器の一連番号
            /// </summary>
            SelectKey,
            /// <summary>
            /// 列数
            /// </summary>
            Length
        }
        /// <summary>
        /// 集計対象部テーブルの列インデックス
        /// </summary>
        private enum BodyColums
        {
            /// <summary>
            /// 年月日
            /// </summary>
            Date = 0,
            /// <summary>
            /// 時分
            /// </summary>
            Time,
            /// <summary>
            /// アラームレベル
            /// </summary>
            Alm,
            /// <summary>
            /// 値
            /// </summary>
            Value
        }

        /// <summary>
        /// Drives setWindowState. init and progressSDRead share one branch that disables both
        /// buttons and shows the marquee, the cancel button and the status text; active reverses
        /// that. FormClosing treats a visible cancel button as a sign that the background read is
        /// still running.
        /// </summary>
        private enum MyWindowState
        {
            init,
            progressSDRead,
            active
        }
        #endregion
        /// <summary>
        /// Signature used by dataTableAddRow to call itself again on the UI thread when a row is
        /// added from the worker thread.
        /// </summary>
        private delegate void DataTableAddRowCallback(DataTable dt, object[] dr);
        #region フィールド
        /// <summary>
        /// Sentinels for the running minimum and maximum. Any real timestamp in the same
        /// fixed-width layout compares below DATE_HIGH and above DATE_LOW as a plain string, so the
        /// first value seen always replaces them.
        /// </summary>
        private const string DATE_HIGH = "9999/12/31 23:59:59";
        private const string DATE_LOW = "0000/01/01 00:00:00";

        /// <summary>
        /// Root folder handed to the constructor; the worker started in Form_Shown scans it and
        /// every folder below it.
        /// </summary>
        private string _targetPath = string.Empty;

        /// <summary>
        /// フォルダ名を判定する正規表現
        /// </summary>
        private Regex _regex = new Regex(@"^\d{8}.\d{3}$");

        /// <summary>
        /// Runs initializeGrid; Form_Shown polls IsAlive on the UI thread until it ends.
        /// </summary>
        private Thread _workerThread;       // 対象リストバックアップの処理スレッド

        /// <summary>
        /// Work folder holding the copied CSVs, each named by its running number plus .csv.
        /// initializeGrid recreates it empty and StartSummary deletes it at the end. makeDateTable
        /// reads the copies back from here, so the folder has to survive from the dialog closing
        /// until StartSummary runs.
        /// </summary>
        private string _sdBackup = Path.Combine(Constants.WORK_DIR, "SDbackup");

        /// <summary>
        /// キャンセルフラグ
        /// </summary>
        private bool _isCanceled;

        /// <summary>
        /// 集計対象ファイル数
        /// </summary>
        private int _fileAccessMaxCounter;

        /// <summary>
        /// 集計実行中の進捗表示制御
        /// </summary>
        private ProgressWatcher _progressWatcher;

        /// <summary>
        /// 追加先のXDB
        /// </summary>
        private string _appendTargetXDB = string.Empty;

        /// <summary>
        /// 集計対象のサマリーデータの件数
        /// </summary>
        private int _summaryRecordCount;

        /// <summary>
        /// 日別テーブル名のコレクション
        /// </summary>
        private List<string> _dateTableNames;

        /// <summary>
        /// 集計対象部作業用データテーブル
        /// </summary>
        private DataTable _summaryDT = new DataTable();

        /// <summary>
        /// 年別テーブル名のコレクション
        /// </summary>
        private List<string> _yearTableNames;

        /// <summary>
        /// 集計中止ボタン
        /// </summary>
        private Button ProcessCancelButton = new Button();

        /// <summary>
        /// 集計対象のサマリーデータの先頭の日付
        /// </summary>
        private string _startDateTime = DATE_HIGH;

        /// <summary>
        /// 集計対象のサマリーデータの末尾の日付
        /// </summary>
        private string _endDateTime = DATE_LOW;

        /// <summary>
        /// 選択する機器チャンネル選択時の入力用テーブル
        /// </summary>
        private DataTable _selectChannelIn;

        /// <summary>
        /// 選択する機器チャンネル選択時の出力用テーブル
        /// </summary>
        private DataTable _selectChannelOut;

        /// <summary>
        /// Column names for _summaryDT and the channel tables. The order of the Add calls in the
        /// constructor, not these names, fixes the column indexes that BarColumns and the dr[1] and
        /// dr[7] lookups rely on.
        /// </summary>
        private string COLUMN_NAME_CHECK = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LIST_CHECK;
        private string COLUMN_NAME_KIKI = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LIST_KIKI;
        private string COLUMN_NAME_NUMBER = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LIST_NUMBER;
        /// <summary>
        /// The hidden start and end columns get an ORG suffix because a DataTable refuses two
        /// columns with the same name, and the visible columns already use the plain resource text.
        /// </summary>
        private string COLUMN_NAME_START = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LIST_START + "ORG";
        private string COLUMN_NAME_END = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LIST_END + "ORG";
        private string COLUMN_NAME_START_VIEW = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LIST_START;
        private string COLUMN_NAME_END_VIEW = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LIST_END;
        /// <summary>
        /// SelectKey and ChannelType are fixed names rather than resource texts; both appear in the
        /// DataTable filter strings built in this class.
        /// </summary>
        private string COLUMN_NAME_SELECT_KEY = "SelectKey";
        private string COLUMN_NAME_CHANNEL = "ChannelType";
        private string COLUMN_NAME_CHANNEL_LABEL = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LIST_CHANNEL;

        #endregion

        #region 外に公開・参照するプロパティ
        /// <summary>
        /// 集計実行のキャンセルフラグ
        /// </summary>
        public bool isCanceled
        {
            // This is the flag that ProcessCancelButton and FormClosing set. initializeGrid,
            // getSubfolders and initializeTableNames poll it, while makeDateTable and the later
            // summary steps poll _progressWatcher.IsCanceled instead.
            get { return _isCanceled; }
            set { _isCanceled = value; }
        }

        /// <summary>
        /// サマリーデータの有無
        /// </summary>
        public bool ExistSummaryRecord
        {
            // Meaningful only after StartSummary. startSummaryImp resets the count to zero and
            // insertDataTable adds one per stored minute, so this is true only when at least one
            // minute was written.
            get { return (_summaryRecordCount > 0); }
        }

        /// <summary>
        /// プログレスバーの最大値
        /// </summary>
        public int ProgressMaximumValue
        {
            // Number of backup files makeDateTable will open, which is also the number of Progress
            // calls it makes when nothing is canceled. getFileAccessMaxCounter fills it when Exec
            // succeeds.
            get { return _fileAccessMaxCounter; }
        }
        #endregion

        #region イニシャライズ
        /// <summary>
        /// An empty target database tells startSummaryImp to create a new work database instead of
        /// copying an existing one.
        /// </summary>
        public SummaryDialog(string targetPath)
            : this(targetPath, string.Empty)
        {
        }

        public SummaryDialog(string targetPath, string targetDB)
        {
            // Formの初期化
            _appendTargetXDB = targetDB;
            // Must run before the lines below, which set texts on the title label, buttons, menu
            // items and status strip that it creates.
            InitializeComponent();

            _targetPath = targetPath;

            // 画面の初期化
            this.Text = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_LBL;
            TitleLabel.Text = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_TITLE_LBL;
            ExecButton.Text = EnergyViewer.Properties.Resources.IDS_FRM_SUMMARY_EXEC_BTN;
            CloseButton.Text = EnergyViewer.Properties.Resources.IDS_BTN_CANCEL;
            CheckOnMenuItem.Text = EnergyViewer.Properties.Resources.IDS_CHECK_ON_LBL;
            CheckOffMenuItem.Text = EnergyViewer.Properties.Resources.IDS_CHECK_OFF_LBL;
            ProcessCancelButton.Text = EnergyViewer.Properties.Resources.IDS_BTN_CANCEL;
            ProcessCancelButton.Click += new EventHandler(ProcessCancelButton_Click);
            // Hosting the extra button in the status strip places it beside the progress bar. Its
            // Visible state later tells FormClosing whether the background read is running.
            StatusStripSummary.Items.Add(new ToolStripControlHost(ProcessCancelButton));
            // init falls through to the progressSDRead branch, so both buttons stay disabled until
            // Form_Shown has finished reading.
            setWindowState(MyWindowState.init);

            //************************************
            // データグリッドの設定
            //************************************
            // テーブルのデキる子のひな形を作る
            _summaryDT.Columns.Add(COLUMN_NAME_CHECK, typeof(Boolean));
            // Apart from the Boolean check column, the Add calls create string columns. The nine
            // columns are added in BarColumns order, giving Length = 9, the same size as the
            // object[9] rows that initializeGrid adds.
            _summaryDT.Columns.Add(COLUMN_NAME_KIKI);
            _summaryDT.Columns.Add(COLUMN_NAME_NUMBER);
            _summaryDT.Columns.Add(COLUMN_NAME_START_VIEW);
            _summaryDT.Columns.Add(COLUMN_NAME_END_VIEW);
            _summaryDT.Columns.Add(COLUMN_NAME_START);
            _summaryDT.Columns.Add(COLUMN_NAME_END);
            // This column holds the '|'-joined running numbers of the backup files for that row,
            // not file paths; makeDateTable and getFileAccessMaxCounter split it again.
            _summaryDT.Columns.Add("Path");
            _summaryDT.Columns.Add(COLUMN_NAME_SELECT_KEY);
            // 列の設定
            SummaryGrid.DataSource = _summaryDT;
            // チェック
            SummaryGrid.Columns[0].Width = 50;
            // 機器名
            SummaryGrid.Columns[1].Width = 140;
            // The grid builds its columns from the DataSource, so these indexes follow the column
            // order of _summaryDT. Only the check column stays editable, and columns 5 to 8 are
            // hidden because they hold the sortable timestamps, the backup numbers and SelectKey.
            SummaryGrid.Columns[1].ReadOnly = true;
            // 機器番号
            SummaryGrid.Columns[2].Width = 130;
            SummaryGrid.Columns[2].ReadOnly = true;
            // 開始日時
            SummaryGrid.Columns[3].Width = 140;
            SummaryGrid.Columns[3].ReadOnly = true;
            // 終了日時
            SummaryGrid.Columns[4].Width = 140;
            SummaryGrid.Columns[4].ReadOnly = true;
            // 開始日時判定用
            SummaryGrid.Columns[5].Visible = false;
            // 終了日時判定用
            SummaryGrid.Columns[6].Visible = false;
            // CHチャンネルのパスの一覧
            SummaryGrid.Columns[7].Visible = false;
            // 機種横並びの判定用一連番号
            SummaryGrid.Columns[8].Visible = false;

            // 複数行選択するように制御
            SummaryGrid.MultiSelect = true;
        }
        #endregion

        #region メインウィンドウ生成時の制御
        /// <summary>
        /// [集計開始]ボタンの制御
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ExecButton_Click(object sender, EventArgs e)
        {
            // チェック入りを抜き出す
            DataRow[] chkDR = _summaryDT.Select(
                    string.Format("[{0}] = '{1}'", COLUMN_NAME_CHECK, true)
                );

            // The filter compares the Boolean column with the text True, so untouched rows (still
            // false) are left out. With nothing checked the dialog stays open after the warning.
            if (chkDR.Length <= 0)
            {
                MessageBox.Show(
                        Resources.IDS_MSG_WARNNING04,
                        Resources.IDS_MSG_TITLE_WARNING,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning
                    );
                return;
            }

            // 検索条件の作成
            StringBuilder sbCriteria = new StringBuilder();
            // Builds one OR-joined term per checked row, for example two rows give (kiki = 'A' AND
            // SelectKey = '0') OR (kiki = 'B' AND SelectKey = '3'). A kiki found in several
            // folders is therefore matched only for the rows actually checked.
            foreach (DataRow dr in chkDR)
            {
                // １つ目もカッコで包まないと、
                // ||でつながるところ、Viewを起動時にポップアップされる
                // パラメータエラーになる
                string op = (sbCriteria.Length == 0) ? string.Empty : " OR ";
                sbCriteria.Append(string.Format(
                        "{0}([{1}] = '{2}' AND [{3}] = '{4}')",
                        op, COLUMN_NAME_KIKI, dr[(int)BarColumns.Kiki].ToString(), COLUMN_NAME_SELECT_KEY, dr[(int)BarColumns.SelectKey])
                    );
            }

            string sortOrder = string.Format("[{0}],[{1}]", COLUMN_NAME_KIKI, COLUMN_NAME_CHANNEL_LABEL);
            // The view keeps only the channel rows of the checked grid rows and sorts them by
            // kiki, then by channel label.
            DataView dv = new DataView(_selectChannelIn, sbCriteria.ToString(), sortOrder, DataViewRowState.CurrentRows);

            // ToTable with distinct set to true and without SelectKey merges rows that share check
            // state, kiki and channel. A channel choice therefore covers that kiki in every
            // checked folder. ExistSelectChannel reads this table during the summary.
            _selectChannelOut = dv.ToTable(true, COLUMN_NAME_CHECK, COLUMN_NAME_KIKI, COLUMN_NAME_CHANNEL_LABEL, COLUMN_NAME_CHANNEL);

            using (SelectChannelDialog selChannelDialog = new SelectChannelDialog(_selectChannelOut))
            {
                // Cancelling the channel dialog returns before the file count and the close, so
                // the user can choose again.
                if (selChannelDialog.ShowDialog(this) == DialogResult.Cancel)
                {
                    return;
                }
            }

            // 集計対象ファイル数のカウント
            getFileAccessMaxCounter(chkDR);

            // ダイアログを閉じる(画面表示以外はここまで)
            DialogResult = DialogResult.OK;
            // Closing with OK is all that Exec does here. The summary itself runs later through
            // StartSummary, which relies on _summaryDT, _selectChannelOut and the backup folder
            // still being in place.
            Close();
        }
        #endregion

        #region スレッド
        /// <summary>
        /// サマリー作成の制御を行う
        /// </summary>
        /// <param name="progressWatcher">進捗表示更新オブジェクト</param>
        public void StartSummary(ProgressWatcher progressWatcher)
        {
            try
            {
                // The watcher must not be null: startSummaryImp and the make methods call
                // IsCanceled and Progress on it without a check.
                _progressWatcher = progressWatcher;
                startSummaryImp();
            }
            catch (Exception ex)
            {
                // Logs the message, class name, method name and stack trace, then passes the
                // exception on to the caller; the finally block below still runs.
                Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName, ex.Message + "{0}.{1} StackTrace:{2}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.StackTrace);
                //************************
                // 処理中断するので、集計期間は使用しない
                //************************
                _startDateTime = DATE_HIGH;
                throw ex;
            }
            finally
            {
                // Whether the run succeeds, fails or is canceled, the backup copies are removed. A
                // failed delete is swallowed so that it cannot replace an exception already on its
                // way out.
                if (Directory.Exists(_sdBackup))
                {
                    try
                    {
                        Directory.Delete(_sdBackup, true);
                    }
                    catch (Exception)
                    {
                    }
                }
                // Cleared so the dialog keeps no reference to the caller's watcher once the run is
                // over.
                _progressWatcher = null;
            }
        }

        /// <summary>
        /// Builds everything in XDBFileUtil.WorkDB and copies it to CurrentDB only at the very end,
        /// so any early return leaves CurrentDB untouched.
        /// </summary>
        private void startSummaryImp()
        {
            // キャンセルフラグを戻す
            _isCanceled = false;
            // チェック入りを抜き出す
            DataRow[] chkDR = _summaryDT.Select(
                    string.Format("[{0}] = '{1}'", COLUMN_NAME_CHECK, true)
                );
            // With no checked row nothing is built, and the watcher is not marked canceled on this
            // path.
            if (chkDR.Length <= 0)
            {
                return;
            }
            _summaryRecordCount = 0;

            //*************************************
            // 集計作業用DB：SDbackup.XDB のテーブル作成
            //*************************************
            if (string.IsNullOrEmpty(_appendTargetXDB))
            {
                // A new summary starts from an empty work database. An append copies the chosen
                // database into the work file so that its existing tables and properties are
                // extended.
                XDBFileUtil.CreateDB(XDBFileUtil.WorkDB);
            }
            else
            {
                XDBFileUtil.CopyDB(_appendTargetXDB, XDBFileUtil.WorkDB);
            }
            using (SQLiteConnection sqConn = new SQLiteConnection("Data Source=" + XDBFileUtil.WorkDB))
            {
                sqConn.Open();

                // Must run before makeDateTable. It fills _dateTableNames and _yearTableNames from
                // the copied database so that createDateTable does not create date tables that
                // already exist.
                initializeTableNames(sqConn);

                if (string.IsNullOrEmpty(_appendTargetXDB))
                {
                    // 新規ファイル作成
                    XDBFileUtil.T_Datatype.Create(sqConn);
                }
                else
                {
                    // In append mode only the save_state property is written, with an empty value;
                    // T_Datatype is created only for a new database.
                    XDBFileUtil.T_Property.Insert(sqConn, XDBFileUtil.T_Property.tags.save_state, string.Empty);
                }

                //*************************
                // 各データテーブルの作成
                //*************************
                makeDateTable(sqConn, chkDR);

                // A cancel during file reading stops here, before the T_Tables, channel, year and
                // property tables are written. The connection then closes and CurrentDB is not
                // replaced.
                if (_progressWatcher.IsCanceled)
                {
                    return;
                }

                //***************************
                // 日時主テーブルのデータ挿入
                //***************************
                XDBFileUtil.T_Tables.MakeTable(sqConn, _dateTableNames);

                //***********************
                // チャンネル一覧テーブル
                //***********************
                if (_progressWatcher.IsCanceled)
                {
                    return;
                }
                XDBFileUtil.T_Channel.MakeChannel(sqConn);

                //*******************************************
                // サマリーテーブル（年）
                //*******************************************
                makeYearTable(sqConn);

                //*******************************************
                // サマリーデータ取込み期間のテーブル
                //*******************************************
                makePropertyTable(sqConn);
            }

            // When no minute was stored, the watcher is marked canceled, ExistSummaryRecord stays
            // false and CurrentDB is left as it was.
            if (!ExistSummaryRecord)
            {
                _progressWatcher.IsCanceled = true;
                return;
            }

            // 中断時の処理
            if (_progressWatcher.IsCanceled)
            {
                return;
            }
            //**********************
            // 一時ファイルをコピー
            //**********************
            XDBFileUtil.CopyDB(XDBFileUtil.WorkDB, XDBFileUtil.CurrentDB);
        }

        /// <summary>
        /// Collects the date and year names already present in an appended database and empties
        /// each year summary table it finds. makeYearTable later passes every date table, old and
        /// new, to S_Year.MakeYearSummary. For a new database both lists stay empty.
        /// </summary>
        private void initializeTableNames(SQLiteConnection cnn)
        {
            _dateTableNames = new List<string>();
            _yearTableNames = new List<string>();

            if (string.IsNullOrEmpty(_appendTargetXDB)) return;

            if (_isCanceled) return;

            using (SQLiteTransaction sqTran = cnn.BeginTransaction())
            {
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    string query = @"
select     
    year,
    month,
    date
from T_Tables
group by year, month, date
order by year, month, date
";
                    cmd.CommandText = query;

                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        using (SQLiteCommand cmdNoQuery = cnn.CreateCommand())
                        {
                            while (reader.Read())
                            {
                                // Joins year, month and date into one name. This matches the
                                // yyyyMMdd form createDateTable uses when the stored parts are
                                // four, two and two digits.
                                _dateTableNames.Add(reader["year"].ToString() + reader["month"].ToString() + reader["date"].ToString());

                                string year = reader["year"].ToString();
                                // Years are tracked so that each S_ table is cleared only once,
                                // even though a year appears on many date rows.
                                if (!_yearTableNames.Contains(year))
                                {
                                    _yearTableNames.Add(year);

                                    // 年集計テーブルのデータ削除;
                                    query = "delete from \"S_{0}\"";
                                    // Double quotes inside the year are doubled so the value stays
                                    // inside the quoted SQLite table name.
                                    cmdNoQuery.CommandText = string.Format(query, year.Replace("\"", "\"\""));
                                    cmdNoQuery.Prepare();
                                    cmdNoQuery.ExecuteNonQuery();
                                }
                            }
                        }
                    }
                    // All deletes commit together. If one throws, the transaction is disposed
                    // without Commit and the year tables keep their rows.
                    sqTran.Commit();
                }
            }
        }

        /// <summary>
        /// セッションの日別情報テーブルの作成
        /// </summary>
        /// <param name="cnn">コネクション</param>
        /// <param name="rows">スキンによりチェックの入ったrow</param>
        private void makeDateTable(SQLiteConnection cnn, DataRow[] rows)
        {
            if (!string.IsNullOrEmpty(_appendTargetXDB))
            {
                // When appending, the saved period becomes the starting minimum and maximum, so
                // the period written by makePropertyTable covers old and new data. The stored
                // value has 16 characters because makePropertyTable cuts it, so ':00' restores the
                // seconds of the DATE_HIGH layout.
                string value = XDBFileUtil.T_Property.GetValue(cnn, XDBFileUtil.T_Property.tags.start);
                if (!string.IsNullOrEmpty(value))
                {
                    _startDateTime = value + ":00";
                }
                value = XDBFileUtil.T_Property.GetValue(cnn, XDBFileUtil.T_Property.tags.end);
                if (!string.IsNullOrEmpty(value))
                {
                    _endDateTime = value + ":00";
                }
            }

            //*********************
            // ファイルのアクセス
            //*********************
            using (SQLiteTransaction sqTran = cnn.BeginTransaction())
            {
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    //***************
                    // 機器１台ごとの処理
                    //***************
                    foreach (DataRow dr in rows)
                    {
                        if (_progressWatcher.IsCanceled)
                        {
                            break;
                        }
                        //***************
                        // １機器のパスを分割
                        //***************
                        string[] paths = dr[7].ToString().Split(new char[] { '|' });
                        //***************
                        // 日単位での処理
                        //***************
                        foreach (string p in paths)
                        {
                            if (_progressWatcher.IsCanceled)
                            {
                                break;
                            }
                            // Reads the copy made by initializeGrid, not the original file in the
                            // target folder.
                            string readFile =  _sdBackup + string.Format(@"\{0}.csv", p);
                            EquoPfFileIF fileIF = new EquoPfFileIF(readFile);
                            Dictionary<string, object> csvHeader = fileIF.GetHeader();
                            DataTable csvBody = fileIF.GetChannelData();
                            //**************
                            // チャンネル単位
                            //**************
                            int channelNum = int.Parse(csvHeader["CHANNEL_NUM"].ToString());
                            for (int i = 0; i < channelNum; i++)
                            {
                                if (_progressWatcher.IsCanceled)
                                {
                                    break;
                                }
                                //*****************
                                // チャンネルの取得
                                //*****************
                                string channelType = ((Dictionary<string, string>)csvHeader[string.Format("#CH{0}", (i + 1))])["#CH:KIND"];
                                DataRow channelInfoDR = XDBFileUtil.getDataTypeInfo(channelType);
                                // 演算データ(計算CH)の場合は、集計対象外とする
                                if (channelInfoDR["IS_VIRTUAL"].ToString() != Constants.IS_VIRTUAL_OFF)
                                {
                                    continue;
                                }

                                //*****************
                                // KIKI
                                //*****************
                                string kiki = string.Empty;
                                // For a channel, kiki comes from the computer name in IND files
                                // and from the per-channel serial list in MTR files; any other
                                // file type leaves it empty.
                                if (fileIF.FileType == EquoPfFileKeys.EquoPfFileType.IND)
                                {
                                    kiki = csvHeader["COMPUTER_NAME"].ToString();
                                }
                                else if (fileIF.FileType == EquoPfFileKeys.EquoPfFileType.MTR)
                                {
                                    kiki = ((List<string>)csvHeader["#CH:SERIAL"])[i];
                                }

                                // An MTR file can carry channels of several kiki values and can be
                                // listed under several grid rows, so only the channels of this
                                // row's kiki are summed.
                                if (kiki != dr[1].ToString())
                                {
                                    //***********************
                                    // 集計対象の機器を絞り込む
                                    //***********************
                                    continue;
                                }
                                // The channel must be checked for this kiki in _selectChannelOut.
                                // That table has no SelectKey, so the answer is the same for every
                                // folder of the kiki.
                                if (!ExistSelectChannel(kiki, channelType))
                                {
                                    //***********************
                                    // 集計対象のチャネルを絞り込む
                                    //***********************
                                    continue;
                                }

                                //*******************
                                // メニターブロック番号
                                //*******************
                                string child_unit = string.Empty;
                                if (csvHeader.ContainsKey("#CH:CHILD_UNIT_NO"))
                                {
                                    child_unit = ((List<string>)csvHeader["#CH:CHILD_UNIT_NO"])[i].ToString();
                                }
                                // The unit number becomes KM plus its text, or "-" when the header
                                // has no such list or the entry is empty; insertDataTable stores
                                // it as place_id.
                                child_unit = (!string.IsNullOrEmpty(child_unit)) ? "KM" + child_unit : "-";

                                //*********************
                                // チャンネルの内容の定義取得
                                //*********************
                                int decimalPoint = int.Parse(channelInfoDR["DECIMAL_POINT"].ToString());
                                string summaryType = channelInfoDR["SUMMARY_TYPE"].ToString();
                                //*********************
                                // チャンネルの内容の値取得
                                //*********************
                                string where = string.Format(
                                        "COLUMN{0} <> '{1}' AND COLUMN{0} <> '{2}' AND COLUMN{0} <> '{3}'",
                                        ((int)BodyColums.Value + i + 1),
                                        int.MaxValue,
                                        int.MaxValue - 1,
                                        int.MaxValue - 2
                                    );
                                // The filter above names columns from 1 while the row indexer
                                // below counts from 0: for channel i = 0 it tests COLUMN4 and
                                // reads index 3, the same column. Rows equal to int.MaxValue,
                                // int.MaxValue - 1 or int.MaxValue - 2 are dropped, and the text
                                // sort on day then time puts the rows in the order the minute
                                // grouping needs.
                                string sort = "COLUMN1, COLUMN2";
                                DataRow[] channelDR = csvBody.Select(where, sort);
                                //*********************
                                // 日付単位での集計値取得
                                //*********************
                                string day = string.Empty;
                                string time = string.Empty;
                                decimal befVal = 0;
                                MsData msData = new MsData(summaryType, decimalPoint);
                                // Groups the rows by minute. The key is the day plus the first
                                // five characters of the time, and the rest of the time from
                                // position 6 on goes into MsData. For example, rows at 10:00:05,
                                // 10:00:40 and 10:01:10 store 10:00 with two values when the
                                // minute changes, then 10:01 with one value at the last row.
                                for (int j = 0; j < channelDR.Length; j++)
                                {
                                    string l_day = channelDR[j][0].ToString();
                                    string l_time = channelDR[j][1].ToString().Substring(0, 5);
                                    string l_msTime = channelDR[j][1].ToString().Substring(6);
                                    decimal l_val = decimal.Parse(channelDR[j][(int)BodyColums.Value + i].ToString());

                                    // The first row sets the minute key and the previous value, so
                                    // for that row befVal equals its own value.
                                    if (day == string.Empty)
                                    {
                                        day = l_day;
                                        time = l_time;

                                        befVal = l_val;
                                    }
                                    //**********************
                                    // 日、分が切り替わったとき
                                    //**********************
                                    if (l_day + l_time != day + time)
                                    {
                                        // An empty collection is not stored. This can happen for
                                        // the integral type when only the first row fell into that
                                        // minute.
                                        if (msData.Count != 0)
                                        {
                                            // 日付ごとのコレクションの格納先テーブルへ格納
                                            insertDataTable(cmd, day, time, kiki, child_unit, channelType, msData, false);
                                        }

                                        msData = new MsData(summaryType, decimalPoint);
                                        day = l_day;
                                        time = l_time;
                                    }
                                    //*********************
                                    // 最終行が切り替わった直後のとき
                                    //*********************
                                    if (j == channelDR.Length - 1 && l_day + l_time == day + time)
                                    {
                                        // The last row is added to the current minute and stored
                                        // at once, and the loop ends. If the collection is still
                                        // empty, nothing is stored.
                                        if (!(summaryType == Constants.SUMMARY_INTEGRAL && j == 0))
                                        {
                                            msData.Add(l_msTime, l_val, befVal);
                                        }
                                        if (msData.Count == 0) break;
                                        // 日付ごとのコレクションの格納先テーブルへ格納
                                        insertDataTable(cmd, day, time, kiki, child_unit, channelType, msData, false);
                                        break;
                                    }
                                    //*********************
                                    // 上記以外
                                    //*********************
                                    if (!(summaryType == Constants.SUMMARY_INTEGRAL && j == 0))
                                    {
                                        // For the integral type the very first row is skipped
                                        // because there is no earlier value to pair it with. Every
                                        // other row passes its value together with the previous
                                        // row's value.
                                        msData.Add(l_msTime, l_val, befVal);
                                    }
                                    // Updated on every row that is not the last, across minute
                                    // boundaries too, so it always holds the value of the row
                                    // before.
                                    befVal = l_val;
                                }
                            }
                            // Called once per backup file opened, even when a cancel cut the
                            // channel loop short.
                            _progressWatcher.Progress();
                        }
                    }
                    sqTran.Commit();
                }
            }
        }
        /// <summary>
        /// Returns true only when _selectChannelOut has a row for this kiki and channel whose check
        /// column reads True.
        /// </summary>
        private bool ExistSelectChannel(string selectKiki, string selectChannel)
        {
            string criteria = string.Format(
                "[{0}] = '{1}' AND [{2}] = '{3}' AND [{4}] = '{5}'",
                COLUMN_NAME_CHECK, true,
                COLUMN_NAME_KIKI, selectKiki,
                COLUMN_NAME_CHANNEL, selectChannel
                );
            string sort = string.Empty;
            DataRow[] drSelChannel = _selectChannelOut.Select(criteria, sort);
            if (drSelChannel.Length > 0)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// サマリー情報の登録テーブルへデータを格納する
        /// </summary>
        /// <param name="cmd"></param>
        /// <param name="day"></param>
        /// <param name="time"></param>
        /// <param name="epc_place_id"></param>
        /// <param name="place_id"></param>
        /// <param name="channel_type"></param>
        /// <param name="msData"></param>
        private void insertDataTable(SQLiteCommand cmd, string day, string time, string epc_place_id, string place_id, string channel_type, MsData msData, bool isReplace)
        {
            //*************
            // 新規作成した月日テーブルにデータを格納
            //*************
            string datetime = day + " " + time;
            // Parses the joined day and minute text, then formats the year with four digits and
            // the other parts with two, so the table names and key columns always have a fixed
            // width.
            DateTime time2 = DateTime.Parse(datetime);

            string year = time2.Year.ToString("0000");
            string month = time2.Month.ToString("00");
            string date = time2.Day.ToString("00");

            string hour = time2.Hour.ToString("00");
            string minute = time2.Minute.ToString("00");
            // Half-hour slot found by comparing the two-digit minute as text: "00" to "29" give
            // "1", and "30" to "59" give "2".
            string baf = (minute.CompareTo("30") < 0) ? "1" : "2";

            //**************************
            // サマリーデータの日付の始めと終わり取得
            //**************************
            if (string.Compare(datetime, _startDateTime) < 0)
            {
                // The period is tracked on the joined minute text as read from the file, compared
                // as a string against the running minimum and maximum.
                _startDateTime = datetime;
            }
            if (string.Compare(datetime, _endDateTime) > 0)
            {
                _endDateTime = datetime;
            }

            //**************************
            // サマリーデータの件数更新
            //**************************
            _summaryRecordCount++;

            //******************
            // 集計作業用DBへ追加
            //******************
            createDateTable(cmd, year, month, date);
            // kiki goes in as epc_place_id and the unit text as place_id. Both calls from
            // makeDateTable pass false for isReplace.
            XDBFileUtil.S_Date.Insert(
                    cmd
                    , year, month, date, hour, minute
                    , epc_place_id, place_id, channel_type, baf
                    , msData
                    , isReplace
                );
        }


        /// <summary>
        /// 対象機器選択画面の日単位のテーブルを作成する
        /// </summary>
        /// <param name="cmd"></param>
        /// <param name="year"></param>
        /// <param name="month"></param>
        /// <param name="date"></param>
        private void createDateTable(SQLiteCommand cmd, string year, string month, string date)
        {
            // コレクションに存在しなかったテーブルは新規作成
            string table = string.Format("{0}{1}{2}", year, month, date);
            // _dateTableNames holds both the tables read from an appended database and those
            // created in this run. Each date table is therefore created at most once, and
            // makeYearTable later sees all of them.
            if (!_dateTableNames.Contains(table))
            {
                XDBFileUtil.S_Date.Create(cmd, table);
                _dateTableNames.Add(table);
            }
        }

        /// <summary>
        /// データ取込み対象ファイル数を取得
        /// </summary>
        /// <param name="rows">スキンによりチェックの入ったrow</param>
        private void getFileAccessMaxCounter(DataRow[] rows)
        {
            // Adds the number of backup files of each checked row; for example "0|4" adds two.
            // This is the number of files makeDateTable opens for these rows.
            foreach (DataRow dr in rows)
            {
                string[] paths = dr[7].ToString().Split(new char[] { '|' });
                _fileAccessMaxCounter += paths.Length;
            }
        }

        /// <summary>
        /// サマリーデータの年単位のテーブルを作成する
        /// </summary>
        /// <param name="cnn">コネクション</param>
        private void makeYearTable(SQLiteConnection cnn)
        {
            // One transaction covers every date table, and it is committed even after a cancel
            // break.
            using (SQLiteTransaction sqTran = cnn.BeginTransaction())
            {
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    foreach (string date in _dateTableNames)
                    {
                        if (_progressWatcher.IsCanceled)
                        {
                            break;
                        }
                        createYearTable(cmd, date);
                    }
                    sqTran.Commit();
                }
            }
        }

        private void createYearTable(SQLiteCommand cmd, string table)
        {
            // Takes the first four characters as the year, which relies on names that begin with
            // the four-digit year, as createDateTable builds them.
            string year = table.Substring(0, 4);
            if (!_yearTableNames.Contains(year))
            {
                _yearTableNames.Add(year);

                // Creates the year table only the first time its year appears. Years already
                // present in an appended database were listed and emptied by initializeTableNames,
                // so they are not created again.
                XDBFileUtil.S_Year.Create(cmd, year);
            }
            // Runs for every date table, so a year table gets one call for each of its date
            // tables.
            XDBFileUtil.S_Year.MakeYearSummary(cmd, table);
        }

        /// <summary>
        /// サマリーデータの取込み期間のプロパティ情報のテーブルを作成する
        /// </summary>
        /// <param name="cnn"></param>
        private void makePropertyTable(SQLiteConnection cnn)
        {
            // A cancel skips writing the period; startSummaryImp then does not copy the work
            // database either.
            if (_progressWatcher.IsCanceled)
            {
                return;
            }

            using (SQLiteTransaction sqTran = cnn.BeginTransaction())
            {
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    // Keeps the first 16 characters, dropping the seconds of the DATE_HIGH layout;
                    // makeDateTable adds ':00' when reading them back. If no record was stored,
                    // the sentinels are written, but startSummaryImp then does not copy the
                    // database.
                    XDBFileUtil.T_Property.Insert(cmd, XDBFileUtil.T_Property.tags.start, _startDateTime.Substring(0, 16));
                    XDBFileUtil.T_Property.Insert(cmd, XDBFileUtil.T_Property.tags.end, _endDateTime.Substring(0, 16));
                    sqTran.Commit();
                }
            }
        }

        #endregion

        #region ボタン操作のイベント処理
        /// <summary>
        /// 集計データ連結画面のキャンセルボタンのイベント
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CloseButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void ProcessCancelButton_Click(object sender, EventArgs e)
        {
            // Only asks the worker to stop; initializeGrid and getSubfolders notice the flag at
            // their next check.
            _isCanceled = true;
        }
        #endregion

        #region スキンのイベント処理
        /// <summary>
        /// Shownイベント
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Form_Shown(object sender, EventArgs e)
        {
            // Disables the buttons and shows the marquee before the worker starts. This also makes
            // FormClosing refuse to close until the read has ended.
            setWindowState(MyWindowState.progressSDRead);
            List<string> errFile = new List<string>();
            // The worker logs any exception itself, and the UI thread below then carries on with
            // whatever rows were already added.
            _workerThread = new Thread(
                    () =>
                    {
                        try
                        {
                            initializeGrid(errFile);
                        }
                        catch (Exception ex)
                        {
                            Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName, ex.Message + "{0}.{1} StackTrace:{2}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.StackTrace);
                        }
                        return;
                    }
                );
            // The worker parses with the invariant culture and keeps the UI culture for resource
            // texts.
            _workerThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
            _workerThread.CurrentCulture = CultureInfo.InvariantCulture;
            _workerThread.Start();

            // The UI thread waits here but keeps pumping messages. dataTableAddRow's Invoke from
            // the worker needs this: without DoEvents, the worker would block on Invoke while this
            // thread waits for the worker to end. Refreshing every 100 ms shows rows as each
            // folder finishes.
            while (_workerThread.IsAlive)
            {
                // 処理中にもUIに対するメッセージに反応させる
                Application.DoEvents();
                Thread.Sleep(100);
                SummaryGrid.Refresh();
            }

            // 集計対象のデータが一件も存在しなかったら
            if (_summaryDT.Rows.Count == 0)
            {
                // Switching to active first hides the cancel button, so FormClosing does not
                // refuse the Close call below.
                setWindowState(MyWindowState.active);

                if (errFile.Count > 0)
                {
                    // Files that failed to parse are listed before the warning that no data was
                    // found.
                    OpenFileErrorDialog dlg = new OpenFileErrorDialog(errFile);
                    dlg.ShowDialog();
                }

                // SDとして存在しません。（フォルダはあるが結果List.csvがない場合）
                MessageBox.Show(
                        Resources.IDS_MSG_WARNNING03,
                        Resources.IDS_MSG_TITLE_WARNING,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning
                    );
                DialogResult = DialogResult.Cancel;
                Close();
            }
            else
            {
                // 読み込み完了
                setWindowState(MyWindowState.active);
                // カレントセルをクリア
                SummaryGrid.CurrentCell = null;

                if (errFile.Count > 0)
                {
                    OpenFileErrorDialog dlg = new OpenFileErrorDialog(errFile);
                    dlg.ShowDialog();
                }
            }
        }
        /// <summary>
        /// Adds every directory below folderName, each one before its own subfolders (depth first);
        /// the cancel flag stops any further descent.
        /// </summary>
        private void getSubfolders(string folderName, ref ArrayList subFolders)
        {
            if (_isCanceled)
            {
                return;
            }
            foreach (string subFolder in Directory.GetDirectories(folderName))
            {
                subFolders.Add(subFolder);
                getSubfolders(subFolder, ref subFolders);
            }
        }
        /// <summary>
        /// 集計対象の選択テーブルの作成
        /// </summary>
        /// <param name="errFile"></param>
        private void initializeGrid(List<string> errFile)
        {
            //******************
            // 作業用ディレクトリ作成
            //******************
            clearSDbackupDirectory();

            // Reset after the backup folder is recreated, so a cancel left over from an earlier
            // read does not stop this one.
            _isCanceled = false;

            initializeSelectChannel();

            ArrayList arrFolders = new ArrayList();
            // The target folder itself is added after all its subfolders, so it is scanned last.
            getSubfolders(_targetPath, ref arrFolders);
            arrFolders.Add(_targetPath);

            // fid numbers the files in scan order and names their backup copies. It advances only
            // after a file parsed without an exception and had at least one body row.
            int fid = 0;

            foreach (string folder in arrFolders)
            {
                if (_isCanceled)
                {
                    break;
                }

                // Only CSV files directly in this folder are read. The readFile dictionary below
                // is keyed by kiki and rebuilt for each folder, so the same kiki found in two
                // folders gives two grid rows with different SelectKey values.
                string[] files = Directory.GetFiles(folder, "*.csv", SearchOption.TopDirectoryOnly);

                //**************************
                // [機器]-[主ファイルの配列]の連想配列
                //**************************
                Dictionary<string, object[]> readFile = new Dictionary<string, object[]>();

                //***********
                // ファイルパスを順番に取得する
                //***********
                foreach (string file in files)
                {
                    if (_isCanceled)
                    {
                        break;
                    }

                    // ファイルをオープンしてデータを取得
                    Logger.ForDebug.Write(LogLevel.Debug, Application.ProductName, "FILE:{0}", file);

                    try
                    {
                        EquoPfFileIF FileIfObj = new EquoPfFileIF(file);

                        Dictionary<string, object> csvHeader = FileIfObj.GetHeader();
                        DataTable csvBody = FileIfObj.GetChannelData();
                        //**************
                        // 演算チャンネル除き
                        //**************
                        int channelNum = int.Parse(csvHeader["CHANNEL_NUM"].ToString());
                        // A file without body rows is skipped before any channel is looked at, so
                        // it gets no backup copy and no number.
                        if (csvBody.Rows.Count <= 0)
                        {
                            continue;
                        }
                        for (int i = 0; i < channelNum; i++)
                        {
                            if (_isCanceled)
                            {
                                break;
                            }
                            //*****************
                            // チャンネルの取得
                            //*****************
                            string channelType = ((Dictionary<string, string>)csvHeader[string.Format("#CH{0}", (i + 1))])["#CH:KIND"];
                            DataRow channelInfoDR = XDBFileUtil.getDataTypeInfo(channelType);
                            // 演算データ(計算CH)の場合は、集計対象外とする
                            if (channelInfoDR["IS_VIRTUAL"].ToString() != Constants.IS_VIRTUAL_OFF)
                            {
                                continue;
                            }

                            //*****************
                            // KIKI
                            //*****************
                            string kiki = string.Empty;
                            if (FileIfObj.FileType == EquoPfFileKeys.EquoPfFileType.IND)
                            {
                                kiki = csvHeader["COMPUTER_NAME"].ToString();
                            }
                            else if (FileIfObj.FileType == EquoPfFileKeys.EquoPfFileType.MTR)
                            {
                                kiki = ((List<string>)csvHeader["#CH:SERIAL"])[i];
                            }
                            else
                            {
                                // Files that are neither IND nor MTR add no channels, but they
                                // still use up a number.
                                break;
                            }

                            object[] values = null;
                            //*************************
                            // すでに他のファイルでKIKIが登録済みなら
                            //*************************
                            if (readFile.ContainsKey(kiki))
                            {
                                values = readFile[kiki];
                            }
                            //************************
                            // まだKIKIが追加されていないなら
                            //************************
                            else
                            {
                                // A new row starts unchecked. Its period starts from the
                                // _startDateTime and _endDateTime fields, which hold DATE_HIGH and
                                // DATE_LOW before any summary has run. Its SelectKey is the number
                                // of the first file of this kiki in the folder.
                                values = new object[9];
                                readFile.Add(kiki, values);

                                //******************
                                // 集計対象かどうか
                                //******************
                                values[0] = false;

                                //********************
                                // 集計実行の期間に用いる日付
                                //********************
                                values[5] = _startDateTime;
                                values[3] = getTimeToLocalString(_startDateTime);

                                values[6] = _endDateTime;
                                values[4] = getTimeToLocalString(_endDateTime);

                                //******************
                                // 集計に用いるCHリスト
                                //******************
                                values[7] = new List<string>();
                                //*******************
                                // 集計によるチャンネル選択に用いるキー
                                //*******************
                                values[8] = fid;
                            }

                            //******************
                            // バックアップのファイル名
                            //******************
                            string backupPath = _sdBackup + string.Format(@"\{0}.csv", fid);

                            //***************
                            // 対象機器の管理番号
                            //***************
                            values[1] = kiki;

                            //***************
                            // バックアップ対象
                            //***************
                            values[2] = getNumber(file, kiki, FileIfObj.FileType);

                            //***************
                            // グリッド表示用の開始日時
                            //***************
                            string startTimeTo = csvBody.Rows[0][0].ToString() + " " + csvBody.Rows[0][1].ToString().Substring(0, 8);
                            // Start and end come from the first and last body rows, with the time
                            // cut to 8 characters. They are compared as text with this kiki's
                            // range so far, so a later file of the same kiki can only widen the
                            // range.
                            if (startTimeTo.CompareTo(values[5].ToString()) < 0)
                            {
                                values[5] = startTimeTo;
                                values[3] = getTimeToLocalString(startTimeTo);
                            }
                            //***************
                            // グリッド表示用の終了日時
                            //***************
                            int last = csvBody.Rows.Count - 1;
                            string endTimeTo = csvBody.Rows[last][0].ToString() + " " + csvBody.Rows[last][1].ToString().Substring(0, 8);
                            if (endTimeTo.CompareTo(values[6].ToString()) > 0)
                            {
                                values[6] = endTimeTo;
                                values[4] = getTimeToLocalString(endTimeTo);
                            }

                            //***************
                            // バックアップを開始（ファイルごとに一度だけ）
                            //***************
                            List<string> FidList = (List<string>)values[7];
                            // A file is copied once per kiki: for several channels of one kiki,
                            // only the first triggers the copy, and the number joins the list that
                            // makeDateTable reads. Resetting the attributes to normal lets the
                            // later recursive deletes remove the copy even when the source was
                            // read-only.
                            if (!FidList.Contains(fid.ToString()))
                            {
                                FidList.Add(fid.ToString());
                                File.Copy(file, backupPath, true);
                                File.SetAttributes(backupPath, FileAttributes.Normal);
                            }

                            //***************
                            // 選択対象のチェックリストボックス表示用
                            //***************
                            string criteria = string.Format(
                                "[{0}] = '{1}' AND [{2}] = '{3}' AND [{4}] = '{5}'",
                                COLUMN_NAME_KIKI, kiki,
                                COLUMN_NAME_CHANNEL, channelType,
                                COLUMN_NAME_SELECT_KEY, values[8]
                                );
                            string sort = string.Empty;
                            DataRow[] drSelChannel = _selectChannelIn.Select(criteria, sort);
                            // Adds one channel row per kiki, channel and SelectKey; its initial
                            // check comes from getModelChannleCheck.
                            if (drSelChannel.Length <= 0)
                            {
                                DataRow drRow = _selectChannelIn.NewRow();

                                string typeId = ((Dictionary<string, string>)csvHeader[string.Format("#CH{0}", (i + 1))])["#CH:TYPE_ID"];
                                drRow[COLUMN_NAME_CHECK] = getModelChannleCheck(typeId, channelType);
                                drRow[COLUMN_NAME_KIKI] = kiki;
                                drRow[COLUMN_NAME_CHANNEL_LABEL] = getChannelLabel(channelType);
                                drRow[COLUMN_NAME_CHANNEL] = channelType;
                                drRow[COLUMN_NAME_SELECT_KEY] = values[8];
                                _selectChannelIn.Rows.Add(drRow);
                            }
                        }
                        // Reached also when the channel loop broke early, so such a file still
                        // uses up its number.
                        fid++;
                    }
                    catch (DataNotFoundException ex)
                    {
                        Logger.ForDebug.Write(LogLevel.Error, Application.ProductName, ex.Message);
                        errFile.Add(file);
                        continue;
                    }
                    catch (EquoFileFormatException ex)
                    {
                        Logger.ForDebug.Write(LogLevel.Error, Application.ProductName, ex.Message);
                        errFile.Add(file);
                        continue;
                    }
                    catch (NotEquoFileException ex)
                    {
                        // Files that are not of the expected kind are skipped quietly and are not
                        // added to errFile.
                        Logger.ForDebug.Write(LogLevel.DebugDetail, Application.ProductName, ex.Message);
                        continue;
                    }
                    catch (Exception ex)
                    {
                        Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName, ex.Message + "{0}.{1} StackTrace:{2}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.StackTrace);
                        errFile.Add(file);
                        continue;
                    }
                }

                foreach (object[] dr in readFile.Values)
                {
                    List<string> list = (List<string>)dr[7];
                    // After each folder, the number lists are joined with '|', so [0, 4] becomes
                    // "0|4". The rows then go through dataTableAddRow, which moves the add to the
                    // UI thread.
                    dr[7] = string.Join("|", list.ToArray());
                    dataTableAddRow(_summaryDT, dr);
                }
            }
        }

        private string getTimeToLocalString(string dateTime)
        {
            // Replaces the two month characters at positions 5 and 6 with the ConfigUtil.MonthList
            // entry for them, so DATE_HIGH becomes "9999/" + MonthList["12"] + "/31 23:59:59".
            return dateTime.Substring(0, 5) + ConfigUtil.MonthList[dateTime.Substring(5, 2)] + dateTime.Substring(7);
        }

        private void initializeSelectChannel()
        {
            //***************
            // 選択対象の機器チャンネルのリストボックス作成
            //***************
            _selectChannelIn = new DataTable();
            // Uses the same names as the matching _summaryDT columns, which the filter and ToTable
            // call in ExecButton_Click rely on.
            _selectChannelIn.Columns.Add(COLUMN_NAME_CHECK, typeof(Boolean));
            _selectChannelIn.Columns.Add(COLUMN_NAME_KIKI);
            _selectChannelIn.Columns.Add(COLUMN_NAME_CHANNEL_LABEL);
            _selectChannelIn.Columns.Add(COLUMN_NAME_CHANNEL);
            _selectChannelIn.Columns.Add(COLUMN_NAME_SELECT_KEY);
        }

        private void clearSDbackupDirectory()
        {
            if (Directory.Exists(_sdBackup))
            {
                // Deletes any copies left from an earlier read, so old numbered files cannot mix
                // with this run's numbers.
                Directory.Delete(_sdBackup, true);
            }
            Directory.CreateDirectory(_sdBackup);
        }

        /// <summary>
        /// 機器に対するFID
        /// </summary>
        /// <param name="path">機器CH収納フォルダのパス</param>
        /// <param name="kiki">機器番号</param>
        /// <returns></returns>
        private string getNumber(string path, string kiki, EquoPfFileKeys.EquoPfFileType fileType)
        {
            DirectoryInfo dir = Directory.GetParent(path);
            // The parent folder name must be eight digits, any one character and three digits;
            // otherwise the number is empty.
            if (!_regex.IsMatch(dir.Name))
            {
                return string.Empty;
            }
            //***********
            // 機器横並びの間はKIKIだけで処理
            //***********
            if (fileType == EquoPfFileKeys.EquoPfFileType.MTR)
            {
                // For MTR files the matching folder name is used as it is.
                return dir.Name;
            }

            //***********
            // IND連結の場合
            //**********
            if (dir.Parent.Name == kiki)
            {
                // For IND files the folder name counts only when the folder above it has the kiki
                // value as its name.
                return dir.Name;
            }
            return string.Empty;
        }

        /// <summary>
        /// 選択する機器チャンネルを取得する時のチェックボックスの初期化（基本チャンネルは初期化時チェックを入れる）
        /// </summary>
        /// <param name="type_id">ID</param>
        /// <param name="channel_type">機器ID</param>
        /// <returns>チェック時はtrue</returns>
        private bool getModelChannleCheck(string type_id, string channel_type)
        {
            string criteria = string.Format(
                "[{0}] = '{1}' AND [{2}] = '{3}'",
                "TYPE_ID", type_id,
                "CHANNEL_TYPE_ID", channel_type
                );
            // The first match decides. With no match, or with an IS_MAINDATA other than
            // MAINDATA_ON, the channel starts unchecked.
            DataRow[] drModelChannel = Constants.MODEL_CHANNEL_INFO_DT.Select(criteria);
            if (drModelChannel.Length <= 0)
            {
                return false;
            }
            if (drModelChannel[0]["IS_MAINDATA"].ToString() != Constants.MAINDATA_ON)
            {
                return false;
            }
            return true;
        }

        private string getChannelLabel(string channel_type)
        {
            // Uses the same data-type lookup as the channel filtering and reads its label column.
            DataRow dr = XDBFileUtil.getDataTypeInfo(channel_type);
            return dr[MyFileIO.Definition.CHANNEL_TYPE_LABEL].ToString();
        }
        /// <summary>
        /// 選択行をチェックする
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CheckOnMenuItem_Click(object sender, EventArgs e)
        {
            gridOnOff(true);
        }
        /// <summary>
        /// 選択行のチェックを解除
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CheckOffMenuItem_Click(object sender, EventArgs e)
        {
            gridOnOff(false);
        }
        private void gridOnOff(bool flag)
        {
            // Because the grid uses FullRowSelect with MultiSelect, SelectedRows lists whole rows.
            // The DataRow bound to each one in _summaryDT gets the check value directly.
            DataGridViewSelectedRowCollection rows = SummaryGrid.SelectedRows;
            foreach (DataGridViewRow row in rows)
            {
                DataRow dr = ((DataRowView)row.DataBoundItem).Row;
                dr[0] = flag;
            }
        }

        /// <summary>
        /// サマリー選択画面の状態管理
        /// 集計データの取得中などの表示切り替え
        /// </summary>
        /// <param name="ws">状態</param>
        private void setWindowState(MyWindowState ws)
        {
            switch (ws)
            {
                #region 起動時
                // init has no statements of its own and falls through to progressSDRead, so both
                // states look the same.
                case MyWindowState.init:
                #endregion
                #region サマリーのバックアップを取得
                case MyWindowState.progressSDRead:
                    //******************
                    // 各ボタンを非表示
                    //******************
                    ExecButton.Enabled = false;
                    CloseButton.Enabled = false;
                    //*************
                    // プログレスバーの表示
                    //*************
                    ProgressBar.Style = ProgressBarStyle.Marquee;
                    StatusLabel.Text = EnergyViewer.Properties.Resources.IDS_PROGRESS_SDREAD;
                    ProgressBar.Visible = true;
                    StatusLabel.Visible = true;
                    ProcessCancelButton.Visible = true;
                    break;
                #endregion
                #region
                // Shown after reading ends, whether or not rows were found; hiding the cancel
                // button here also lets the form close.
                case MyWindowState.active:
                    //******************
                    // 各ボタンをクリア
                    //******************
                    ExecButton.Enabled = true;
                    CloseButton.Enabled = true;
                    //************************
                    // 集計処理状態文字列のクリア
                    //************************
                    StatusLabel.Text = string.Empty;
                    //*************
                    // プログレスバーの非表示
                    //*************
                    ProgressBar.Visible = false;
                    StatusLabel.Visible = false;
                    ProcessCancelButton.Visible = false;
                    break;
                #endregion
                #region
                default:
                    break;
                #endregion
            }

        }

        private void dataTableAddRow(DataTable dt, object[] dr)
        {
            // From the worker thread, the method calls itself again on the UI thread through
            // Invoke, which waits until the row is added. This keeps changes to the grid-bound
            // DataTable on the UI thread.
            if (SummaryGrid.InvokeRequired)
            {
                DataTableAddRowCallback d = new DataTableAddRowCallback(dataTableAddRow);
                this.Invoke(d, new object[] { dt, dr });
            }
            else
            {
                dt.Rows.Add(dr);
            }
        }

        /// <summary>
        /// While the cancel button is visible, in the init and reading states, closing is always
        /// refused. Answering Yes only sets the cancel flag, and the form can close once Form_Shown
        /// has switched to active.
        /// </summary>
        private void SummaryDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            // 集計実行中の閉じるボタンの制御
            if (ProcessCancelButton.Visible == true)
            {
                DialogResult dr = MessageBox.Show(EnergyViewer.Properties.Resources.IDS_MSG_WARNNING15, Resources.IDS_MSG_TITLE_APP, MessageBoxButtons.YesNo);
                if (dr == DialogResult.Yes)
                {
                    _isCanceled = true;
                }

                e.Cancel = true;
            }
        }
        #endregion
    }
}
