/*
 * Shows the graph, channels and statistics of XDBFileUtil.CurrentDB, a working copy that each
 * open, summary or merge writes before ShowCurrentDB builds a fresh GraphUtil and BindControls
 * pushes the stored GraphState into the controls. Every view control event goes through
 * ChangeState, which applies a change to a copy of the state, redraws through
 * GraphUtil.UpdateGraph and binds again. The isBinding flag makes those events return early while
 * BindControls is writing to the controls. Save writes the state into CurrentDB and then copies
 * CurrentDB to the file. Summary, merge and the full CSV export run on a worker thread through
 * RunJob while the UI thread keeps pumping messages. A second compared database can sit beside the
 * main one in graphUtil.GraphParam and follows its range, pattern and axes.
 */
using System;
using System.Data;
using System.Data.SQLite;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;

using MyFileIO.Exceptions;

using EnergyViewer.Common;
using EnergyViewer.Properties;

namespace EnergyViewer.Forms
{
    /// <summary>
    /// メイン画面
    /// The graph of XDBFileUtil.CurrentDB (the working copy of the opened file), its view controls,
    /// statistics and channels, and the menu joining the file jobs.
    /// </summary>
    public partial class MainForm : Form
    {
        /// <summary>
        /// ｸﾞﾗﾌ処理
        /// </summary>
        private GraphUtil graphUtil;

        /// <summary>
        /// 開いたファイル(上書き保存先)。ﾌｫﾙﾀﾞから新規作成・結合した後は空
        /// </summary>
        private string openedPath = string.Empty;

        /// <summary>
        /// CurrentDBにﾃﾞｰﾀがあるか
        /// </summary>
        private bool dbOpen;

        /// <summary>
        /// 開いてから(保存してから)変更があったか
        /// </summary>
        private bool isChanged;

        /// <summary>
        /// ｺﾝﾄﾛｰﾙを状態から設定中(各ｲﾍﾞﾝﾄを無視する)
        /// </summary>
        private bool isBinding;

        /// <summary>
        /// 実行中の処理の進捗
        /// </summary>
        private ProgressWatcher runningWatcher;

        /// <summary>
        /// 比較用DBの番号
        /// </summary>
        private int compCount;

        /// <summary>
        /// Builds the empty window: no database is loaded yet, so dbOpen is false and UpdateMenu
        /// disables everything that needs data.
        /// </summary>
        public MainForm()
        {
            InitializeComponent();
            // The designer texts are replaced by resource strings, so the menus and labels follow
            // the resource language instead of the designer's Japanese.
            ResourceSetting();
            // The colours must be set before SetData.
            Stats.GridBackColor = Constants.GRID_BACK_COLOR;
            // This first GraphUtil only has the chart and no data; ShowCurrentDB replaces it each
            // time a database is shown.
            graphUtil = new GraphUtil(Chart);
            // With dbOpen still false, only Open, New, Merge, Setting, Manual and Exit stay
            // usable.
            UpdateMenu();
        }

        /// <summary>
        /// 指定したxdbを表示する
        /// </summary>
        /// <param name="path">xdbﾌｧｲﾙ</param>
        public MainForm(string path)
            : this()
        {
            // A damaged file throws DataBrokenException, which Program logs.
            OpenFile(path);
        }

        #region 画面表示

        /// <summary>
        /// リソース設定
        /// </summary>
        private void ResourceSetting()
        {
            // The window title set here is overwritten by UpdateMenu, which appends the opened
            // file name.
            this.Text = Resources.IDS_FRM_MAIN_LBL;
            FileMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_FILE;
            OpenMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_OPEN;
            NewMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_NEW;
            AppendMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_APPEND;
            MargeMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_MERGE;
            CompareMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_COMPARE;
            SaveMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_SAVE;
            SaveAsMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_SAVEAS;
            CsvMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_CSV;
            ExitMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_EXIT;
            ToolMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_TOOL;
            SettingMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_SETTING;
            HelpMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_HELP;
            ManualMenuItem.Text = Resources.IDS_FRM_MAIN_MENU_MANUAL;
            RangeGroup.Text = Resources.IDS_FRM_MAIN_RANGE_LBL;
            MinuteRadio.Text = Resources.IDS_FRM_MAIN_RANGE_MINUTE;
            HourRadio.Text = Resources.IDS_FRM_MAIN_RANGE_HOUR;
            DayRadio.Text = Resources.IDS_FRM_MAIN_RANGE_DAY;
            MonthRadio.Text = Resources.IDS_FRM_MAIN_RANGE_MONTH;
            YearRadio.Text = Resources.IDS_FRM_MAIN_RANGE_YEAR;
            Date30Radio.Text = Resources.IDS_FRM_MAIN_DATE30;
            Date60Radio.Text = Resources.IDS_FRM_MAIN_DATE60;
            PatternGroup.Text = Resources.IDS_FRM_MAIN_PATTERN_LBL;
            SumRadio.Text = Resources.IDS_FRM_MAIN_PATTERN_SUM;
            StackRadio.Text = Resources.IDS_FRM_MAIN_PATTERN_STACK;
            CompRadio.Text = Resources.IDS_FRM_MAIN_PATTERN_COMP;
            LeftAxisLabel.Text = Resources.IDS_FRM_MAIN_AXIS_LEFT;
            RightAxisLabel.Text = Resources.IDS_FRM_MAIN_AXIS_RIGHT;
            CheckColumn.HeaderText = Resources.IDS_FRM_MAIN_GRID_CHECK;
            ColorColumn.HeaderText = Resources.IDS_FRM_MAIN_GRID_COLOR;
            LabelColumn.HeaderText = Resources.IDS_FRM_MAIN_GRID_LABEL;
            KikiColumn.HeaderText = Resources.IDS_FRM_MAIN_GRID_KIKI;
            PlaceColumn.HeaderText = Resources.IDS_FRM_MAIN_GRID_PLACE;
            ProcessCancelButton.Text = Resources.IDS_BTN_CANCEL;
        }

        /// <summary>
        /// ﾒﾆｭｰの有効・無効
        /// </summary>
        private void UpdateMenu()
        {
            // Open, New, Merge, Setting and Exit are never switched here, so they stay available
            // with or without data; the others and the view controls need a loaded database.
            AppendMenuItem.Enabled = dbOpen;
            CompareMenuItem.Enabled = dbOpen;
            SaveMenuItem.Enabled = dbOpen;
            SaveAsMenuItem.Enabled = dbOpen;
            CsvMenuItem.Enabled = dbOpen;
            TopPanel.Enabled = dbOpen;
            ChannelGrid.Enabled = dbOpen;
            // For openedPath "C:\data\a.xdb" the title becomes the label followed by " - a.xdb";
            // after a new summary or a merge openedPath is empty and only the label shows.
            this.Text = Resources.IDS_FRM_MAIN_LBL
                + (string.IsNullOrEmpty(openedPath) ? string.Empty : " - " + Path.GetFileName(openedPath));
        }

        /// <summary>
        /// 表示中のDBのｸﾞﾗﾌﾊﾟﾗﾒｰﾀ
        /// </summary>
        private GraphParam MainParam
        {
            // The main parameters are stored under the CurrentDB path as key; every caller reaches
            // this only after a database has been shown.
            get { return graphUtil.GraphParam[XDBFileUtil.CurrentDB]; }
        }

        /// <summary>
        /// 比較中のDBのｸﾞﾗﾌﾊﾟﾗﾒｰﾀ(なければnull)
        /// </summary>
        private GraphParam CompParam
        {
            get
            {
                // Returns the first key that is neither the main database nor
                // GraphUtil.INIT_GRAPH; OpenCompare removes the previous compared entry before
                // adding a new one, so this finds the single compared database.
                foreach (string key in graphUtil.GraphParam.Keys)
                {
                    if (key != XDBFileUtil.CurrentDB && key != GraphUtil.INIT_GRAPH)
                    {
                        return graphUtil.GraphParam[key];
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// ｸﾞﾗﾌ状態を各ｺﾝﾄﾛｰﾙに反映する
        /// </summary>
        private void BindControls()
        {
            GraphParam param = MainParam;
            GraphState state = param.GraphState;
            // Assigning Checked, SelectedIndex and the date below raises the controls' change
            // events; with isBinding set they return at once instead of calling ChangeState from
            // inside a bind.
            isBinding = true;
            try
            {
                // Each radio is set from the state, so exactly the one matching RangeState ends up
                // checked and no event handler has to work out the choice.
                MinuteRadio.Checked = state.RangeState == GraphState.Range.Minute;
                HourRadio.Checked = state.RangeState == GraphState.Range.Hour;
                DayRadio.Checked = state.RangeState == GraphState.Range.Date;
                MonthRadio.Checked = state.RangeState == GraphState.Range.Month;
                YearRadio.Checked = state.RangeState == GraphState.Range.Year;
                Date30Radio.Checked = state.DateRangeState == GraphState.DateRange.Date30;
                Date60Radio.Checked = state.DateRangeState == GraphState.DateRange.Date60;
                // The 30/60 minute split only applies to the day range, so its panel is disabled
                // for every other range.
                DateRangePanel.Enabled = state.RangeState == GraphState.Range.Date;
                SumRadio.Checked = state.PatternState == GraphState.Pattern.Sum;
                StackRadio.Checked = state.PatternState == GraphState.Pattern.Stack;
                CompRadio.Checked = state.PatternState == GraphState.Pattern.Comp;

                // 左右軸: the items follow the rows of DtDatatype; the right axis may show nothing.
                LeftAxisCombo.Items.Clear();
                RightAxisCombo.Items.Clear();
                // The right list starts with a "none" entry, which shifts every data type one
                // place: with rows [A, B], A is right index 1 and B is right index 2, while the
                // left list keeps A at 0 and B at 1.
                RightAxisCombo.Items.Add(Resources.IDS_FRM_MAIN_AXIS_NONE);
                // The left list stays at -1 (nothing selected) when no row matches the left axis;
                // AxisCombo_SelectedIndexChanged ignores that case.
                LeftAxisCombo.SelectedIndex = -1;
                RightAxisCombo.SelectedIndex = 0;
                DataTable dtDatatype = param.GraphDB.DtDatatype;
                for (int i = 0; i < dtDatatype.Rows.Count; i++)
                {
                    string id = dtDatatype.Rows[i]["data_type_id"].ToString();
                    LeftAxisCombo.Items.Add(dtDatatype.Rows[i]["data_type_label"].ToString());
                    RightAxisCombo.Items.Add(dtDatatype.Rows[i]["data_type_label"].ToString());
                    // AxisStateList[0] is the left axis and [1] the right one; with fewer than two
                    // entries neither list is matched and the defaults above remain.
                    if (state.AxisStateList.Count > 1 && state.AxisStateList[0].DatatypeId == id)
                    {
                        LeftAxisCombo.SelectedIndex = i;
                    }
                    if (state.AxisStateList.Count > 1 && state.AxisStateList[1].DatatypeId == id)
                    {
                        RightAxisCombo.SelectedIndex = i + 1;
                    }
                }

                // 年月日
                DateState.GraphState = state;
                // The data bounds are given before the current date so UpdateControl can hold the
                // date between StartDataDate and EndDataDate.
                DateState.StartDate = param.StartDataDate;
                DateState.EndDate = param.EndDataDate;
                DateState.CurrentDate = state.DateState;
                DateState.UpdateControl();

                // ﾁｬﾝﾈﾙ一覧
                ChannelGrid.Rows.Clear();
                foreach (DataRow dr in state.DtChannel.Rows)
                {
                    // The check column value is compared as lowercase text, so both a bool true
                    // ("True") and a stored string "true" count as checked.
                    bool check = dr["check"].ToString().ToLower() == "true";
                    // The key built from epc_place_id, place_id and channel_type is the one used
                    // to look up the channel's line colour in param.YColor.
                    string key = graphUtil.CreateYKey(dr["epc_place_id"].ToString(), dr["place_id"].ToString(), dr["channel_type"].ToString());
                    int row = ChannelGrid.Rows.Add(check, dr["color"].ToString(), dr["channel_user_label"].ToString(),
                                                   dr["epc_place_id"].ToString(), dr["place_id"].ToString());
                    // A channel drawn in the graph shows its line colour; the others the dummy colour.
                    bool shown = check && state.GetAxisState(dr["data_type_id"].ToString()).DatatypeId != "";
                    DataGridViewCell cell = ChannelGrid.Rows[row].Cells[ColorColumn.Index];
                    cell.Style.Font = Constants.BAR_GRID_COLOR_FONT;
                    // The line colour is used only when the channel is shown and YColor has its
                    // key; otherwise the cell gets Constants.DUMMY_COLOR.
                    cell.Style.ForeColor = (shown && param.YColor.ContainsKey(key)) ? param.YColor[key] : Constants.DUMMY_COLOR;
                    // The cell is filled too: without Wingdings (Mono) the marker is no square.
                    cell.Style.BackColor = cell.Style.ForeColor;
                    // The selection colours match the cell so the marker does not change colour
                    // when its row is selected.
                    cell.Style.SelectionForeColor = cell.Style.ForeColor;
                    cell.Style.SelectionBackColor = cell.Style.ForeColor;
                }

                // 統計
                Stats.SetData(param);
            }
            finally
            {
                // Resetting in finally matters: if a bind step threw and isBinding stayed true,
                // every later control event would be ignored.
                isBinding = false;
            }
            // Menus and view controls are re-enabled only after binding, once dbOpen reflects the
            // loaded data.
            UpdateMenu();

            // UpdateControl keeps the date inside the data; a date it moved is drawn as well.
            if (DateState.CurrentDate != state.DateState)
            {
                // This ChangeState binds again, but by then the control and state dates match, so
                // it does not recurse further; allDB is false because only the main date moved.
                ChangeState(s => s.DateState = DateState.CurrentDate, false);
            }
        }

        /// <summary>
        /// ｸﾞﾗﾌ状態を変更して再描画する
        /// </summary>
        /// <param name="change">状態の変更</param>
        /// <param name="allDB">比較中のDBにも適用するか</param>
        private void ChangeState(Action<GraphState> change, bool allDB)
        {
            // Events raised during binding, or before any database is loaded, are dropped here so
            // that no state exists to change.
            if (isBinding || !dbOpen)
            {
                return;
            }
            Cursor = Cursors.WaitCursor;
            try
            {
                // When allDB is set, the compared database gets the same change first, on its own
                // state, so range, pattern and axes stay in step with the main graph.
                GraphParam comp = CompParam;
                if (allDB && comp != null)
                {
                    GraphState cs = comp.GraphState.Copy();
                    change(cs);
                    graphUtil.UpdateGraph(cs);
                }
                // The change is applied to Copy() of the main state, and the copy is passed to
                // UpdateGraph to redraw.
                GraphState s = MainParam.GraphState.Copy();
                change(s);
                graphUtil.UpdateGraph(s);
                // Any accepted change marks the data as unsaved, so ConfirmSave asks before the
                // next open, summary, merge or close.
                isChanged = true;
            }
            finally
            {
                // The wait cursor is removed even when UpdateGraph throws.
                Cursor = Cursors.Default;
            }
            // Binding after the redraw shows the state as it now stands; if UpdateGraph threw,
            // this step is skipped.
            BindControls();
        }

        /// <summary>
        /// 軸の表示項目を設定する
        /// </summary>
        /// <param name="s">ｸﾞﾗﾌ状態</param>
        /// <param name="no">軸番号(0:左、1:右)</param>
        /// <param name="id">ﾃﾞｰﾀ種別ID(空で非表示)</param>
        /// <param name="dtDatatype">ﾃﾞｰﾀ種別</param>
        private static void SetAxis(GraphState s, int no, string id, DataTable dtDatatype)
        {
            // A fresh axis is built rather than edited, so nothing of the previous data type is
            // kept; AxisStateList[no] must already exist.
            GraphAxisState axis = new GraphAxisState();
            axis.No = no;
            foreach (DataRow row in dtDatatype.Rows)
            {
                // Only a row whose data_type_id matches fills the axis; for the empty "none" id no
                // row matches and SetDataFromDatatypeRow is never called.
                if (row["data_type_id"].ToString() == id)
                {
                    axis.SetDataFromDatatypeRow(row);
                }
            }
            // As on first display, the channels of the new data type are checked and give the
            // axis its summary type.
            foreach (DataRow dr in s.DtChannel.Rows)
            {
                // With an empty DatatypeId no channel is touched; otherwise every channel of that
                // data type is checked, and the last matching one sets SummaryType.
                if (axis.DatatypeId != "" && dr["data_type_id"].ToString() == axis.DatatypeId)
                {
                    dr["check"] = true;
                    axis.SummaryType = dr["summary_type"].ToString();
                }
            }
            s.AxisStateList[no] = axis;
        }

        #endregion

        #region 表示の変更

        private void DateState_CurrentDateChanged(object sender, EventArgs e)
        {
            // The date control can report the date the state already holds; returning here avoids
            // a redraw and a needless change flag.
            if (isBinding || !dbOpen || DateState.CurrentDate == MainParam.GraphState.DateState)
            {
                return;
            }
            // The date is read into a local before the lambda, so the change uses the value from
            // this event.
            DateTime date = DateState.CurrentDate;
            ChangeState(s => s.DateState = date, false);
        }

        private void RangeRadio_CheckedChanged(object sender, EventArgs e)
        {
            // Switching radios raises CheckedChanged twice, for the one unchecked and for the one
            // checked; only the checked one goes on, so there is one redraw per switch.
            if (isBinding || !((RadioButton)sender).Checked)
            {
                return;
            }
            // The range is read from all five radios, not from the sender, because a click on
            // Date30 or Date60 in its own panel leaves the range radios as they were.
            GraphState.Range range = MinuteRadio.Checked ? GraphState.Range.Minute
                                   : HourRadio.Checked ? GraphState.Range.Hour
                                   : DayRadio.Checked ? GraphState.Range.Date
                                   : MonthRadio.Checked ? GraphState.Range.Month
                                   : GraphState.Range.Year;
            GraphState.DateRange dateRange = Date60Radio.Checked ? GraphState.DateRange.Date60 : GraphState.DateRange.Date30;
            // Range and day split are applied together, and to the compared database as well
            // (allDB true).
            ChangeState(s => { s.RangeState = range; s.DateRangeState = dateRange; }, true);
        }

        private void PatternRadio_CheckedChanged(object sender, EventArgs e)
        {
            if (isBinding || !((RadioButton)sender).Checked)
            {
                return;
            }
            // As with the range, only the newly checked radio passes the guard above, and the
            // three radios give the pattern.
            GraphState.Pattern pattern = SumRadio.Checked ? GraphState.Pattern.Sum
                                       : StackRadio.Checked ? GraphState.Pattern.Stack
                                       : GraphState.Pattern.Comp;
            ChangeState(s => s.PatternState = pattern, true);
        }

        private void AxisCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A left index of -1 means no data type is chosen on the left, which happens after a
            // bind with no matching axis.
            if (isBinding || !dbOpen || LeftAxisCombo.SelectedIndex < 0)
            {
                return;
            }
            DataTable dtDatatype = MainParam.GraphDB.DtDatatype;
            // The left index maps straight to a DtDatatype row, while the right index is reduced
            // by one for the "none" entry: right index 1 gives row 0, and index 0 gives an empty
            // id that hides the right axis.
            string left = dtDatatype.Rows[LeftAxisCombo.SelectedIndex]["data_type_id"].ToString();
            string right = RightAxisCombo.SelectedIndex > 0
                ? dtDatatype.Rows[RightAxisCombo.SelectedIndex - 1]["data_type_id"].ToString() : string.Empty;
            // Both axes are rebuilt through SetAxis, which also checks the channels of the chosen
            // data types; the main database's data type table is used for the compared one too.
            ChangeState(s => { SetAxis(s, 0, left, dtDatatype); SetAxis(s, 1, right, dtDatatype); }, true);
        }

        private void ChannelGrid_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Only clicks on the check column of a real row count; the header row has index -1.
            if (isBinding || e.RowIndex < 0 || e.ColumnIndex != CheckColumn.Index)
            {
                return;
            }
            int row = e.RowIndex;
            // The toggle is worked out from DtChannel rather than the grid cell, whose value may
            // not yet be committed; this uses the row order set in BindControls.
            bool check = MainParam.GraphState.DtChannel.Rows[row]["check"].ToString().ToLower() != "true";
            ChangeState(s => s.DtChannel.Rows[row]["check"] = check, false);
        }

        #endregion

        #region ファイル

        /// <summary>
        /// xdbﾌｧｲﾙを開いて表示する
        /// </summary>
        /// <param name="path">xdbﾌｧｲﾙ</param>
        /// <returns>表示したか</returns>
        private bool OpenFile(string path)
        {
            // SQLite and format errors while checking, copying or showing are rethrown as
            // DataBrokenException with the path added; the menu handler shows a warning for it.
            try
            {
                // When the file is refused, false is returned before CurrentDB is touched, so the
                // graph shown and openedPath stay as they were.
                if (!CheckVersion(path))
                {
                    return false;
                }
                // The file is copied into the working database, so every later change stays in
                // CurrentDB until Save copies it back.
                XDBFileUtil.CopyDB(path, XDBFileUtil.CurrentDB);
                // A copy of a read-only file would refuse the saved state.
                XDBFileUtil.DeleteReadonly(XDBFileUtil.CurrentDB);
                // False keeps the state stored in the file, so the graph opens as it was last
                // saved.
                ShowCurrentDB(false);
            }
            catch (SQLiteException ex)
            {
                throw new DataBrokenException(path + ": " + ex.Message, ex);
            }
            catch (FormatException ex)
            {
                throw new DataBrokenException(path + ": " + ex.Message, ex);
            }
            // openedPath and the change flag are set only after the graph is shown, so a failed
            // open does not change the save target.
            openedPath = path;
            isChanged = false;
            UpdateMenu();
            return true;
        }

        /// <summary>
        /// ないﾌｧｲﾙは断り、v1.0のﾌｧｲﾙは確認後に変換し、ﾊﾞｰｼﾞｮﾝを確認する
        /// </summary>
        private bool CheckVersion(string path)
        {
            // SQLite would create a missing file, so a missing path is refused here.
            if (!File.Exists(path))
            {
                // The warning names the missing path under the message.
                MessageBox.Show(Resources.IDS_MSG_WARNNING02 + Environment.NewLine + path,
                                Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            // For a file that needs migration, the user can decline with No and nothing is opened;
            // on Yes, ConvertV1ToV2 is called on the chosen path before any copy is made.
            if (XDBMigration.NeedForMigration(path))
            {
                if (MessageBox.Show(Resources.IDS_MSG_WARNNING17, Resources.IDS_MSG_TITLE_APP, MessageBoxButtons.YesNo) == DialogResult.No)
                {
                    return false;
                }
                XDBMigration.ConvertV1ToV2(path);
            }
            // The version is checked after any conversion, so a converted file must also pass it.
            if (!XDBFileUtil.VersionCheck(path))
            {
                MessageBox.Show(Resources.IDS_MSG_WARNNING06,
                                Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            return true;
        }

        /// <summary>
        /// CurrentDBのｸﾞﾗﾌを表示する(比較中のDBは閉じる)
        /// </summary>
        /// <param name="initializeState">保存された状態を使わず全期間を表示するか</param>
        private void ShowCurrentDB(bool initializeState)
        {
            // A new GraphUtil drops all earlier parameters, including a compared database, so only
            // CurrentDB is drawn.
            graphUtil = new GraphUtil(Chart);
            // True draws the full period with a new state; false uses the state saved in the
            // database.
            graphUtil.UpdateGraph(XDBFileUtil.CurrentDB, initializeState);
            dbOpen = true;
            BindControls();
        }

        /// <summary>
        /// 変更を保存するか確認する
        /// </summary>
        /// <returns>続けてよいか</returns>
        private bool ConfirmSave()
        {
            // With no data or no change since opening or saving, there is nothing to ask about.
            if (!dbOpen || !isChanged)
            {
                return true;
            }
            DialogResult res = MessageBox.Show(Resources.IDS_MSG_WARNNING01, Resources.IDS_MSG_TITLE_APP, MessageBoxButtons.YesNoCancel);
            if (res == DialogResult.Cancel)
            {
                return false;
            }
            // No continues and discards the changes; Yes saves to openedPath, and when that is
            // empty Save shows a dialog, so cancelling it returns false and the calling action
            // stops.
            return res == DialogResult.No || Save(openedPath);
        }

        /// <summary>
        /// ｸﾞﾗﾌ状態をCurrentDBに保存し、ﾌｧｲﾙへｺﾋﾟｰする
        /// </summary>
        /// <param name="path">保存先(空なら選択する)</param>
        /// <returns>保存したか</returns>
        private bool Save(string path)
        {
            // An empty path, as for Save As or data not yet saved to a file, asks for a target.
            if (string.IsNullOrEmpty(path))
            {
                using (SaveFileDialog dlg = new SaveFileDialog())
                {
                    dlg.Filter = Resources.IDS_XDB_FILTER;
                    // The dialog suggests the current file name when one exists.
                    dlg.FileName = string.IsNullOrEmpty(openedPath) ? string.Empty : Path.GetFileName(openedPath);
                    if (dlg.ShowDialog(this) != DialogResult.OK)
                    {
                        return false;
                    }
                    path = dlg.FileName;
                }
            }
            // A read-only target is refused before anything is written.
            if (XDBFileUtil.IsReadonly(path))
            {
                MessageBox.Show(Resources.IDS_MSG_WARNNING08 + Environment.NewLine + path,
                                Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            // The state must be written into CurrentDB before the copy; otherwise the file would
            // get the data without the current view.
            graphUtil.SaveState(XDBFileUtil.CurrentDB);
            XDBFileUtil.CopyDB(XDBFileUtil.CurrentDB, path);
            // The chosen path becomes the target for later saves, so Save As also moves where Save
            // writes.
            openedPath = path;
            isChanged = false;
            UpdateMenu();
            return true;
        }

        private void OpenMenuItem_Click(object sender, EventArgs e)
        {
            // Unsaved changes are dealt with before the dialog, so a cancelled question leaves
            // everything as it is.
            if (!ConfirmSave())
            {
                return;
            }
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.Filter = Resources.IDS_XDB_FILTER;
                if (dlg.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                try
                {
                    OpenFile(dlg.FileName);
                }
                catch (DataBrokenException ex)
                {
                    // A damaged file is logged and reported.
                    Util.Logger.ForDebug.Write(Util.LogLevel.Error, Application.ProductName, ex.Message);
                    MessageBox.Show(Resources.IDS_MSG_WARNNING05 + Environment.NewLine + dlg.FileName,
                                    Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        private void SaveMenuItem_Click(object sender, EventArgs e)
        {
            // After a new summary or a merge openedPath is empty, so this behaves like Save As.
            Save(openedPath);
        }

        private void SaveAsMenuItem_Click(object sender, EventArgs e)
        {
            Save(string.Empty);
        }

        private void ExitMenuItem_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closing is refused while a job runs, since RunJob keeps pumping messages and the
            // close request can arrive mid-job; otherwise unsaved changes are confirmed first.
            if (runningWatcher != null || !ConfirmSave())
            {
                e.Cancel = true;
            }
        }

        #endregion

        #region 集計・結合・CSV出力

        /// <summary>
        /// 処理を別ｽﾚｯﾄﾞで実行し、進捗を表示する(ｷｬﾝｾﾙ可)
        /// </summary>
        /// <param name="message">進捗の書式({0}に%)</param>
        /// <param name="maximum">進捗の最大値</param>
        /// <param name="job">処理</param>
        /// <returns>進捗(IsCanceledで中断を判定)</returns>
        private ProgressWatcher RunJob(string message, int maximum, Action<ProgressWatcher> job)
        {
            // The watcher is handed to the job, which reports progress and reads IsCanceled
            // through it.
            ProgressWatcher pw = new ProgressWatcher(message, maximum);
            // Progress is raised on the worker thread, so BeginInvoke moves the update onto the UI
            // thread without blocking the worker.
            pw.ProgressEvent += (s, e) => BeginInvoke((MethodInvoker)delegate
            {
                // The value is held to the bar's maximum so a job reporting past it cannot push
                // the bar out of range.
                ProgressBar.Value = Math.Min(e.Value, ProgressBar.Maximum);
                StatusLabel.Text = e.Message;
            });
            // An exception from the job is captured here and thrown again on the UI thread after
            // the worker ends.
            Exception error = null;
            // The UI culture is passed to the worker so its resource messages use the same
            // language as the window.
            CultureInfo uiCulture = Thread.CurrentThread.CurrentUICulture;
            Thread thread = new Thread(() =>
            {
                // As in SummaryDialog's worker, dates and numbers are written invariant.
                Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
                Thread.CurrentThread.CurrentUICulture = uiCulture;
                try
                {
                    job(pw);
                }
                catch (Exception ex)
                {
                    error = ex;
                }
            });
            // A background thread does not keep the process alive if the application ends.
            thread.IsBackground = true;

            runningWatcher = pw;
            // The menu and view controls are disabled because DoEvents below still delivers user
            // input; only the cancel button stays usable.
            MainMenu.Enabled = false;
            TopPanel.Enabled = false;
            ChannelGrid.Enabled = false;
            // A zero maximum is raised to 1, so a job with maximum 0 still gets a valid bar.
            ProgressBar.Maximum = Math.Max(maximum, 1);
            ProgressBar.Value = 0;
            ProgressBar.Visible = true;
            ProcessCancelButton.Visible = true;
            try
            {
                thread.Start();
                // The loop waits at most 20 ms at a time and pumps messages in between, so the
                // window repaints and progress and cancel clicks are handled during the job.
                while (thread.IsAlive)
                {
                    Application.DoEvents();
                    thread.Join(20);
                }
                // One last pump runs any progress updates queued by BeginInvoke before the thread
                // ended.
                Application.DoEvents();
            }
            finally
            {
                // The finally block restores the window even when the loop throws; UpdateMenu then
                // enables TopPanel and ChannelGrid only if data is loaded, while MainMenu is
                // enabled here.
                runningWatcher = null;
                MainMenu.Enabled = true;
                ProgressBar.Visible = false;
                ProcessCancelButton.Visible = false;
                StatusLabel.Text = string.Empty;
                UpdateMenu();
            }
            if (error != null)
            {
                // The worker's exception reaches the caller only after the window has been
                // restored.
                throw error;
            }
            return pw;
        }

        private void ProcessCancelButton_Click(object sender, EventArgs e)
        {
            if (runningWatcher != null)
            {
                // Only the flag is set; the job stops when it next reads IsCanceled.
                runningWatcher.IsCanceled = true;
            }
        }

        /// <summary>
        /// 機器ﾃﾞｰﾀのﾌｫﾙﾀﾞからxdbを作成する(追加する)
        /// </summary>
        /// <param name="append">表示中のDBに追加するか</param>
        private void Summary(bool append)
        {
            // Unsaved changes are confirmed before the folder is chosen, because the summary
            // replaces or extends CurrentDB.
            if (!ConfirmSave())
            {
                return;
            }
            string folder;
            using (FolderBrowserDialog dlg = new FolderBrowserDialog())
            {
                dlg.Description = Resources.IDS_FRM_MAIN_FOLDER_SELECT;
                if (dlg.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                folder = dlg.SelectedPath;
            }
            Summary(folder, append);
        }

        /// <summary>
        /// 機器ﾃﾞｰﾀのﾌｫﾙﾀﾞを集計して表示する
        /// </summary>
        /// <param name="folder">機器ﾃﾞｰﾀのﾌｫﾙﾀﾞ</param>
        /// <param name="append">表示中のDBに追加するか</param>
        private void Summary(string folder, bool append)
        {
            // For append, the dialog is given CurrentDB so the summary is added to the data shown;
            // otherwise it gets only the folder.
            using (SummaryDialog dlg = append ? new SummaryDialog(folder, XDBFileUtil.CurrentDB) : new SummaryDialog(folder))
            {
                if (dlg.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                // StartSummary runs on the worker with the dialog's progress maximum.
                ProgressWatcher pw = RunJob(Resources.IDS_PROGRESS_SUMMARY, dlg.ProgressMaximumValue, dlg.StartSummary);
                // When cancelled or nothing was summarised, the method returns before
                // ShowCurrentDB, so openedPath and the change flag are left as they were.
                if (pw.IsCanceled || !dlg.ExistSummaryRecord)
                {
                    return;
                }
            }
            // A new summary has no file yet, so Save will ask for a name; an append keeps the
            // opened file as the save target.
            if (!append)
            {
                openedPath = string.Empty;
            }
            // The new data is shown over its full period, and the flag is set after showing so the
            // result counts as unsaved.
            ShowCurrentDB(true);
            isChanged = true;
        }

        private void NewMenuItem_Click(object sender, EventArgs e)
        {
            Summary(false);
        }

        private void AppendMenuItem_Click(object sender, EventArgs e)
        {
            Summary(true);
        }

        private void MargeMenuItem_Click(object sender, EventArgs e)
        {
            if (!ConfirmSave())
            {
                return;
            }
            // Several files can be selected for one merge.
            string[] files;
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.Filter = Resources.IDS_XDB_FILTER;
                dlg.Multiselect = true;
                if (dlg.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                files = dlg.FileNames;
            }
            Marge(files);
        }

        /// <summary>
        /// xdbﾌｧｲﾙを結合して表示する
        /// </summary>
        /// <param name="files">結合するxdbﾌｧｲﾙ</param>
        private void Marge(string[] files)
        {
            // The merge writes its result, which ShowCurrentDB then reads as CurrentDB.
            XDBMarge marge = new XDBMarge(files);
            ProgressWatcher pw = RunJob(Resources.IDS_PROGRESS_MARGE, marge.ProgressMaximumValue, marge.StartMarge);
            // Files that could not be merged are listed even when the merge was cancelled.
            if (marge.ErrFiles.Count > 0)
            {
                using (OpenFileErrorDialog dlg = new OpenFileErrorDialog(marge.ErrFiles))
                {
                    dlg.ShowDialog(this);
                }
            }
            if (pw.IsCanceled)
            {
                return;
            }
            // With no merged record there is nothing to show, and the earlier display stays.
            if (!marge.ExistMargeRecord)
            {
                MessageBox.Show(this, Resources.IDS_MSG_WARNNING14, Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // A merged result has no file, so openedPath is cleared and the first Save asks for a
            // name.
            openedPath = string.Empty;
            ShowCurrentDB(true);
            isChanged = true;
        }

        private void CompareMenuItem_Click(object sender, EventArgs e)
        {
            // No save question is asked here, because the main database stays loaded and only a
            // compared one is added.
            string path;
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.Filter = Resources.IDS_XDB_FILTER;
                if (dlg.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                path = dlg.FileName;
            }
            OpenCompare(path);
        }

        /// <summary>
        /// 比較するxdbを開いて重ねて表示する
        /// </summary>
        /// <param name="path">xdbﾌｧｲﾙ</param>
        private void OpenCompare(string path)
        {
            try
            {
                if (!CheckVersion(path))
                {
                    return;
                }
                // One file is compared at a time, so the one shown before is closed.
                GraphParam old = CompParam;
                if (old != null)
                {
                    // The previous compared database is removed under its GraphState.DbPath before
                    // the new one is added.
                    graphUtil.GraphParam.Remove(old.GraphState.DbPath);
                }
                // compCount++ gives each compared copy a new name from the CompDB format: the
                // first open uses 0, the next 1.
                string compPath = string.Format(XDBFileUtil.CompDB, compCount++);
                XDBFileUtil.CopyDB(path, compPath);
                XDBFileUtil.DeleteReadonly(compPath);
                // The compared copy is loaded beside the main one, and CompParam finds it
                // afterwards.
                graphUtil.UpdateGraph(compPath);
            }
            catch (SQLiteException ex)
            {
                // SQLite failures are logged and reported, and the method returns before the state
                // is aligned.
                Util.Logger.ForDebug.Write(Util.LogLevel.Error, Application.ProductName, ex.Message);
                MessageBox.Show(Resources.IDS_MSG_WARNNING05 + Environment.NewLine + path,
                                Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // The compared file follows the range, pattern and axis data types shown.
            GraphState main = MainParam.GraphState;
            DataTable dtDatatype = MainParam.GraphDB.DtDatatype;
            // With allDB true the lambda also runs on the main state, where it has no effect: the
            // values equal main's own, and SetAxis is skipped because the ids already match.
            ChangeState(s =>
            {
                s.RangeState = main.RangeState; s.DateRangeState = main.DateRangeState; s.PatternState = main.PatternState;
                for (int i = 0; i < 2; i++)
                {
                    if (s.AxisStateList[i].DatatypeId != main.AxisStateList[i].DatatypeId)
                    {
                        SetAxis(s, i, main.AxisStateList[i].DatatypeId, dtDatatype);
                    }
                }
            }, true);
        }

        private void CsvMenuItem_Click(object sender, EventArgs e)
        {
            bool isAll;
            using (CsvOutputSettingsDialog dlg = new CsvOutputSettingsDialog())
            {
                if (dlg.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                isAll = dlg.IsAll;
            }
            GraphParam comp = CompParam;
            // When a compared database is open, the CSV output includes it.
            CSVUtil csv = (comp == null) ? new CSVUtil(MainParam) : new CSVUtil(MainParam, comp);
            using (SaveFileDialog dlg = new SaveFileDialog())
            {
                dlg.Filter = Resources.IDS_CSV_FILTER;
                // The default name depends on the export kind, and the full export also uses the
                // opened file path.
                dlg.FileName = isAll ? csv.GetDefaultDrEcoFileName(openedPath) : csv.GetDefaultCSVFileName();
                if (dlg.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                csv.FileName = dlg.FileName;
            }
            if (isAll)
            {
                // The full export runs on the worker with progress and cancel; the simple CSV is
                // written directly on the UI thread.
                RunJob(Resources.IDS_PROGRESS_CSV, csv.ProgressMaximumValue, csv.SaveDrEcoM2MFile);
            }
            else
            {
                csv.SaveCSVFile();
            }
        }

        #endregion

        #region 設定・ヘルプ

        private void SettingMenuItem_Click(object sender, EventArgs e)
        {
            using (SettingDialog dlg = new SettingDialog(dbOpen))
            {
                if (dlg.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                // The price label is refreshed on OK even without loaded data.
                Stats.UpdatePriceLabel();
                // Only a channel change with loaded data needs a redraw.
                if (!dlg.IsChannelUpdate || !dbOpen)
                {
                    return;
                }
            }
            // The dialogs changed T_Channel / T_Datatype of CurrentDB: both are read again and the
            // shown state takes the new labels, rates, data types and units.
            graphUtil.GetChannelUpdate(XDBFileUtil.CurrentDB);
            // Channels are read again before the data types, and the tables below are taken after
            // both reloads, so they hold the new values.
            graphUtil.GetDataTypeUpdate(XDBFileUtil.CurrentDB);
            DataTable dtChannel = MainParam.GraphDB.DtChannel;
            DataTable dtDatatype = MainParam.GraphDB.DtDatatype;
            // allDB is false, so only the main state gets the new channels and axis data.
            ChangeState(s =>
            {
                s.UpdateChannel(dtChannel);
                foreach (GraphAxisState axis in s.AxisStateList)
                {
                    foreach (DataRow row in dtDatatype.Rows)
                    {
                        // Axes without a data type are left alone; any other axis takes the
                        // updated row of its data type.
                        if (axis.DatatypeId != "" && row["data_type_id"].ToString() == axis.DatatypeId)
                        {
                            axis.SetDataFromDatatypeRow(row);
                        }
                    }
                }
            }, false);
        }

        private void ManualMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // On Unix, xdg-open is given the quoted help path.
                if (Environment.OSVersion.Platform == PlatformID.Unix)
                {
                    // Mono would run the file itself; the desktop's viewer opens it.
                    Process.Start("xdg-open", "\"" + Constants.HELP_FILE_PATH + "\"");
                }
                else
                {
                    // On other platforms the help path is given to Process.Start directly.
                    Process.Start(Constants.HELP_FILE_PATH);
                }
            }
            catch (Exception ex)
            {
                // Any failure to open the manual is logged, and the path is shown with the
                // warning.
                Util.Logger.ForDebug.Write(Util.LogLevel.Error, Application.ProductName, ex.Message);
                MessageBox.Show(Resources.IDS_MSG_WARNNING09 + Environment.NewLine + Constants.HELP_FILE_PATH,
                                Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        #endregion
    }
}
