/*
 * Handles the device-status side of the main form's two grids. Context-menu handlers write the
 * picked item's text into the dataGridView1 cell under the menu, but only after isValidCell checks
 * the row's status and the device model's parameter rules. After a command is sent,
 * ExecuteAfterProcess and UpdateAfterProcess walk the rows in execute_list. They reach each device
 * through EPCControl on port 2323 and refresh the rows through RowsDataSet and RowsStatusSet.
 * Failures go through RowsRemoteExceptionSet_error and RowsRemoteExceptionSet_status, or reset a
 * row with setRowNone. Row indexes are shared by remoteExecTable, sourceTable, dispTable,
 * dataGridView1 and dataGridView2, so all of them must stay aligned row for row; Cansel_Flag is
 * polled between devices to stop early.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using System.Diagnostics;
using ESRemoteEpcIF;
using System.Globalization;
using ESRemoteUtility;
using System.Threading;
using System.IO;
using Util;

namespace ESRemoteUtility
{
    public partial class MainForm : Form
    {
        #region キャンセル
        /// <summary>
        /// Turns the menu owner's screen position into dataGridView1 client coordinates. It
        /// subtracts the form location, the tab and grid margins and the grid's own location; Y
        /// also removes the window chrome (Size minus ClientSize) and the heights of label1 and
        /// menuStrip1. Example: owner Top 400, form Y 100, chrome 30, label 20, menu 24, zero
        /// margins and grid Y 10 gives 400-100-30-20-24-10 = 216.
        /// </summary>
        private void cmsConversionUnit_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int X = e.ClickedItem.Owner.Left - Location.X
                - this.tabControl1.Margin.Left - this.tabParameterSetting.Margin.Left
                - dataGridView1.Margin.Left - dataGridView1.Location.X;
            int Y = e.ClickedItem.Owner.Top - Location.Y - (this.Size.Height - this.ClientSize.Height)
                - label1.Size.Height - menuStrip1.Size.Height
                - this.tabControl1.Margin.Top - this.tabParameterSetting.Margin.Top
                - dataGridView1.Margin.Top - dataGridView1.Location.Y;
            // 選択された位置に該当するセルを取得する
            var p = dataGridView1.HitTest(X, Y);
            // A negative row index means the point hit a header or empty area, so the value falls
            // back to the first row. Only the row is clamped; the column index is passed on
            // unchanged.
            int rows = p.RowIndex;
            if (p.RowIndex < 0) {
                rows = 0;
            }
            int columns = p.ColumnIndex;
            // isValidCell returns 1 only when the row's status allows editing and the model
            // accepts the column; -1 and -2 both leave the cell untouched.
            if (isValidCell(rows, columns) > 0) {
                dataGridView1[columns, rows].Value = e.ClickedItem.Text;
            }
        }

        /// <summary>
        /// Uses the same coordinate mapping and validity check as cmsConversionUnit_ItemClicked;
        /// only the menu that raises it differs.
        /// </summary>
        private void cmsApplicableCircuit_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int X = e.ClickedItem.Owner.Left - Location.X
                - this.tabControl1.Margin.Left - this.tabParameterSetting.Margin.Left
                - dataGridView1.Margin.Left - dataGridView1.Location.X;
            int Y = e.ClickedItem.Owner.Top - Location.Y - (this.Size.Height - this.ClientSize.Height)
                - label1.Size.Height - menuStrip1.Size.Height
                - this.tabControl1.Margin.Top - this.tabParameterSetting.Margin.Top
                - dataGridView1.Margin.Top - dataGridView1.Location.Y;
            // 選択された位置に該当するセルを取得する
            var p = dataGridView1.HitTest(X, Y);
            int rows = p.RowIndex;
            if (p.RowIndex < 0) {
                rows = 0;
            }
            int columns = p.ColumnIndex;
            if (isValidCell(rows, columns) > 0) {
                dataGridView1[columns, rows].Value = e.ClickedItem.Text;
            }
        }

        /// <summary>
        /// Same placement logic as the other context-menu handlers; the clicked item's text becomes
        /// the cell value.
        /// </summary>
        private void cmsDedicatedCtType_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int X = e.ClickedItem.Owner.Left - Location.X
                - this.tabControl1.Margin.Left - this.tabParameterSetting.Margin.Left
                - dataGridView1.Margin.Left - dataGridView1.Location.X;
            int Y = e.ClickedItem.Owner.Top - Location.Y - (this.Size.Height - this.ClientSize.Height)
                - label1.Size.Height - menuStrip1.Size.Height
                - this.tabControl1.Margin.Top - this.tabParameterSetting.Margin.Top
                - dataGridView1.Margin.Top - dataGridView1.Location.Y;
            // 選択された位置に該当するセルを取得する
            var p = dataGridView1.HitTest(X, Y);
            int rows = p.RowIndex;
            if (p.RowIndex < 0) {
                rows = 0;
            }
            int columns = p.ColumnIndex;
            if (isValidCell(rows, columns) > 0) {
                dataGridView1[columns, rows].Value = e.ClickedItem.Text;
            }
        }

        /// <summary>
        /// Same placement logic as the other context-menu handlers; a negative hit row is again
        /// forced to row 0.
        /// </summary>
        private void cmsFrequency_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int X = e.ClickedItem.Owner.Left - Location.X
                - this.tabControl1.Margin.Left - this.tabParameterSetting.Margin.Left
                - dataGridView1.Margin.Left - dataGridView1.Location.X;
            int Y = e.ClickedItem.Owner.Top - Location.Y - (this.Size.Height - this.ClientSize.Height)
                - label1.Size.Height - menuStrip1.Size.Height
                - this.tabControl1.Margin.Top - this.tabParameterSetting.Margin.Top
                - dataGridView1.Margin.Top - dataGridView1.Location.Y;
            // 選択された位置に該当するセルを取得する
            var p = dataGridView1.HitTest(X, Y);
            int rows = p.RowIndex;
            if (p.RowIndex < 0) {
                rows = 0;
            }
            int columns = p.ColumnIndex;
            if (isValidCell(rows, columns) > 0) {
                dataGridView1[columns, rows].Value = e.ClickedItem.Text;
            }
        }

        /// <summary>
        /// Same placement logic as the other context-menu handlers, gated by isValidCell.
        /// </summary>
        private void cmsMeasurementRange_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int X = e.ClickedItem.Owner.Left - Location.X
                - this.tabControl1.Margin.Left - this.tabParameterSetting.Margin.Left
                - dataGridView1.Margin.Left - dataGridView1.Location.X;
            int Y = e.ClickedItem.Owner.Top - Location.Y - (this.Size.Height - this.ClientSize.Height)
                - label1.Size.Height - menuStrip1.Size.Height
                - this.tabControl1.Margin.Top - this.tabParameterSetting.Margin.Top
                - dataGridView1.Margin.Top - dataGridView1.Location.Y;
            // 選択された位置に該当するセルを取得する
            var p = dataGridView1.HitTest(X, Y);
            int rows = p.RowIndex;
            if (p.RowIndex < 0) {
                rows = 0;
            }
            int columns = p.ColumnIndex;
            if (isValidCell(rows, columns) > 0) {
                dataGridView1[columns, rows].Value = e.ClickedItem.Text;
            }
        }

        /// <summary>
        /// Same placement logic as the other context-menu handlers, gated by isValidCell.
        /// </summary>
        private void cmsNoOfChannelsUsed_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int X = e.ClickedItem.Owner.Left - Location.X
                - this.tabControl1.Margin.Left - this.tabParameterSetting.Margin.Left
                - dataGridView1.Margin.Left - dataGridView1.Location.X;
            int Y = e.ClickedItem.Owner.Top - Location.Y - (this.Size.Height - this.ClientSize.Height)
                - label1.Size.Height - menuStrip1.Size.Height
                - this.tabControl1.Margin.Top - this.tabParameterSetting.Margin.Top
                - dataGridView1.Margin.Top - dataGridView1.Location.Y;
            // 選択された位置に該当するセルを取得する
            var p = dataGridView1.HitTest(X, Y);
            int rows = p.RowIndex;
            if (p.RowIndex < 0) {
                rows = 0;
            }
            int columns = p.ColumnIndex;
            if (isValidCell(rows, columns) > 0) {
                dataGridView1[columns, rows].Value = e.ClickedItem.Text;
            }
        }

        /// <summary>
        /// Same placement logic as the other context-menu handlers, gated by isValidCell.
        /// </summary>
        private void cmsStartTrigger_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int X = e.ClickedItem.Owner.Left - Location.X
                - this.tabControl1.Margin.Left - this.tabParameterSetting.Margin.Left
                - dataGridView1.Margin.Left - dataGridView1.Location.X;
            int Y = e.ClickedItem.Owner.Top - Location.Y - (this.Size.Height - this.ClientSize.Height)
                - label1.Size.Height - menuStrip1.Size.Height
                - this.tabControl1.Margin.Top - this.tabParameterSetting.Margin.Top
                - dataGridView1.Margin.Top - dataGridView1.Location.Y;
            // 選択された位置に該当するセルを取得する
            var p = dataGridView1.HitTest(X, Y);
            int rows = p.RowIndex;
            if (p.RowIndex < 0) {
                rows = 0;
            }
            int columns = p.ColumnIndex;
            if (isValidCell(rows, columns) > 0) {
                dataGridView1[columns, rows].Value = e.ClickedItem.Text;
            }
        }

        /// <summary>
        /// Same placement logic as the other context-menu handlers, gated by isValidCell.
        /// </summary>
        private void cmsEndTrigger_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int X = e.ClickedItem.Owner.Left - Location.X
                - this.tabControl1.Margin.Left - this.tabParameterSetting.Margin.Left
                - dataGridView1.Margin.Left - dataGridView1.Location.X;
            int Y = e.ClickedItem.Owner.Top - Location.Y - (this.Size.Height - this.ClientSize.Height)
                - label1.Size.Height - menuStrip1.Size.Height
                - this.tabControl1.Margin.Top - this.tabParameterSetting.Margin.Top
                - dataGridView1.Margin.Top - dataGridView1.Location.Y;
            // 選択された位置に該当するセルを取得する
            var p = dataGridView1.HitTest(X, Y);
            int rows = p.RowIndex;
            if (p.RowIndex < 0) {
                rows = 0;
            }
            int columns = p.ColumnIndex;
            if (isValidCell(rows, columns) > 0) {
                dataGridView1[columns, rows].Value = e.ClickedItem.Text;
            }
        }

        private void cmbCommand_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox cmb = (ComboBox)sender;
            // An empty selection disables sending at once.
            if (((string)cmb.SelectedItem) == "")
            {
                btnSend.Enabled = false;
                return;
            }
            // Enables sending as soon as one row has a status other than NONE. If every row is
            // NONE, the loop ends without touching btnSend, so it keeps its previous state.
            for (int intIndex = 0; intIndex < remoteExecTable.Rows.Count; intIndex++)
            {
                if (((string)remoteExecTable.Rows[intIndex]["Status"]) != Properties.Resources.IDS_EQUO_STATUS_NONE)
                {
                    btnSend.Enabled = true;
                    return;
                }
            }
        }

        /// <summary>
        /// セルの入力可否チェック
        /// </summary>
        /// <param name="row">対象セル行</param>
        /// <param name="col">対象セル列</param>
        /// <returns></returns>
        private int isValidCell(int row, int col)
        {
            // Rows that are unreachable (NONE) or busy recording, transferring, accessing SD or
            // testing refuse edits with -1.
            if (((string)remoteExecTable.Rows[row]["Status"]) == Properties.Resources.IDS_EQUO_STATUS_NONE 
             || ((string)remoteExecTable.Rows[row]["Status"]) == Properties.Resources.IDS_EQUO_STATUS_REC 
             || ((string)remoteExecTable.Rows[row]["Status"]) == Properties.Resources.IDS_EQUO_STATUS_FTP 
             || ((string)remoteExecTable.Rows[row]["Status"]) == Properties.Resources.IDS_EQUO_STATUS_ACCESS_SD 
             || ((string)remoteExecTable.Rows[row]["Status"]) == Properties.Resources.IDS_EQUO_STATUS_TEST )
            {
                return -1;
            }
            String datapropertyName = dataGridView1.Columns[col].DataPropertyName;
            // 選択デバイスによりEPCクラスを取得
            EpcModelId emIndex = (EpcModelId)(Int32.Parse(sourceTable.Rows[row]["Device_ID"].ToString()));
            IEpc iepc = EPCFactory.Instance.GetEPC(emIndex);
            // EPCのパラメータチェックを実施
            Dictionary<string, object> retDict = iepc.CheckParam(datapropertyName, "", dataGridView1.Rows[row]);
            if((EPCFactory.ResultCode)retDict["RESULT"] == EPCFactory.ResultCode.CHECK_NONE){
                return -2;
            }
            return 1;
        }

        /// <summary>
        /// EPCIF-モバイルコマンド実行処理
        /// </summary>
        /// <param name="EpcControl">EPC制御クラス</param>
        /// <param name="cmd">EPCIF-モバイルコマンド</param>
        /// <param name="cmdData">コマンド実行データ</param>
        private void EpcExecuteCom(EPCControl EpcControl, Command cmd, int cmdData)
        {
            Exception catchException = null;
            // The command runs on a worker thread so the UI thread can keep pumping messages while
            // the device is contacted.
            Thread thread = new Thread(delegate()
            {
                try
                {
                    // Marker files in the application folder choose the worker's UI culture; the
                    // first match among LANG_JA, LANG_EN and LANG_ZH-CHS wins. Without a marker,
                    // any system culture other than Japanese or Chinese falls back to English.
                    // This keeps resource strings looked up on this thread in the same language
                    // choice.
                    if (System.IO.File.Exists(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LANG_JA")))
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo("ja");
                    }
                    else if (System.IO.File.Exists(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LANG_EN")))
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo("en");
                    }
                    else if (System.IO.File.Exists(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LANG_ZH-CHS")))
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo("zh-CHS");
                    }
                    // 上記以外では、システムのカレンチャに依存する
                    else if (!Thread.CurrentThread.CurrentCulture.Name.StartsWith("ja") && 
                             !Thread.CurrentThread.CurrentCulture.Name.StartsWith("zh"))
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo("en");
                    }
                    EpcControl.ExecuteSelect(cmd, cmdData);
                }
                catch (ESRemoteException exc)
                {
                    // Only the message is carried across threads, and the exception type is kept
                    // so the caller's separate ESRemoteException and Exception handlers still
                    // apply.
                    catchException = new ESRemoteException(exc.Message);
                }
                catch (Exception exc)
                {
                    catchException = new Exception(exc.Message);
                }
            });
            thread.Start();
            // Polls every 100 ms and calls Application.DoEvents, so the form stays responsive
            // while the method itself blocks until the worker ends.
            while (thread.IsAlive == true) {
                System.Threading.Thread.Sleep(100);
                Application.DoEvents();
            }
            if (catchException != null) {
                // A failure captured on the worker is rethrown here on the calling thread.
                throw catchException;
            }
        }

        /// <summary>
        /// 2面目Gridをクリアする
        /// </summary>
        /// <param name="row_no">対象の行番号</param>
        /// <param name="from_column">開始する列番号</param>
        /// <param name="to_column">終了する列番号</param>
        private void Grid2Clear(int row_no, int from_column, int to_column)
        {
            // Greys columns from from_column up to but not including to_column.
            for (int intIndex = from_column; intIndex < to_column; intIndex++)
            {
                this.dataGridView2.Rows[row_no].Cells[intIndex].Style.BackColor = Color.DarkGray;
            }
            // Rows whose address is "--" have no device, so their status columns show "--" rather
            // than the NONE text.
            if (((string)remoteExecTable.Rows[row_no]["IP_Address"]) != "--")
            {
                remoteExecTable.Rows[row_no]["Status"] = Properties.Resources.IDS_EQUO_STATUS_NONE;
                remoteExecTable.Rows[row_no]["Error_Status"] = Properties.Resources.IDS_EQUO_STATUS_NONE;
                remoteExecTable.Rows[row_no]["Alarm_Status"] = Properties.Resources.IDS_EQUO_STATUS_NONE;
                remoteExecTable.Rows[row_no]["Check_Time_Lag"] = Properties.Resources.IDS_EQUO_STATUS_NONE;
                remoteExecTable.Rows[row_no]["Recorded_Data_Count"] = Properties.Resources.IDS_EQUO_STATUS_NONE;
            }
            else
            {
                remoteExecTable.Rows[row_no]["Status"] = "--";
                remoteExecTable.Rows[row_no]["Error_Status"] = "--";
                remoteExecTable.Rows[row_no]["Alarm_Status"] = "--";
                remoteExecTable.Rows[row_no]["Check_Time_Lag"] = "--";
                remoteExecTable.Rows[row_no]["Recorded_Data_Count"] = "--";
            }
        }


        #endregion

        // 更新アクセス処理
        public void RowsDataSet(int rows, int column_max1, int column_max2, EPCControl EpcControl)
        {
            // Whites every dataGridView2 cell of the row; the row-count guard skips this while
            // that grid is still empty.
            for (int intIndex = 0; intIndex < column_max2; intIndex++)
            {
                // 2面目のGridはそのまま
                if (this.dataGridView2.Rows.Count > 0) {
                    this.dataGridView2.Rows[rows].Cells[intIndex].Style.BackColor = Color.White;
                }
            }
            if (dataGridView2.Rows.Count > 0) {
                dataGridView2.Rows[rows].ReadOnly = false;
            }
            // Stores the model ID so later isValidCell and Grid1BackColorSet calls can parse it
            // back from this row.
            sourceTable.Rows[rows]["Device_ID"] = (int)EpcControl.ModelID;
            // Status, alarm, time lag and error columns are refreshed first; this also sets the
            // row's colours and read-only flags before parameter values are filled in.
            RowsStatusSet(rows, EpcControl);
            // データ取得結果表示
            if( (dispTable.Rows.Count > 0) && (sourceTable.Rows.Count > 0))
            {
                // Reads every parameter column from the device; the four identity columns are left
                // as they are.
                foreach (DataGridViewColumn dgcolumn in dataGridView1.Columns)
                {
                    String val = "";
                    try
                    {
                        // 取得対象外の項目は、スキップ
                        if (dgcolumn.DataPropertyName == "No" || dgcolumn.DataPropertyName == "Device_Name" ||
                            dgcolumn.DataPropertyName == "Serial_No" || dgcolumn.DataPropertyName == "IP_Address")
                        {
                            continue;
                        }
                        // パラメータ値を取得
                        object objGetData = EpcControl.GetData(dgcolumn.DataPropertyName);
                        // パラメータ値からコンボボックスの対応文字列を取得
                        IEpc iepc = EPCFactory.Instance.GetEPC(EpcControl.ModelID);
                        // Passing the fetched value lets the model translate it into display text;
                        // on CHECK_OK that text is in "VALUE".
                        Dictionary<string, object> retDict = iepc.CheckParam(dgcolumn.DataPropertyName, objGetData.ToString(), dataGridView1.Rows[rows]);
                        if ((EPCFactory.ResultCode)retDict["RESULT"] == EPCFactory.ResultCode.CHECK_OK)
                        {
                            val = (string)retDict["VALUE"];
                            Type dgtype = dataGridView1.Columns[dgcolumn.Name].GetType();
                            DataGridViewComboBoxColumn dgc = new DataGridViewComboBoxColumn();
                            // For combo-box columns, the raw device value is used instead as an
                            // index into the column's items. For example, a device value of 2
                            // shows the third item's text.
                            if (dgtype.Equals(typeof(DataGridViewComboBoxColumn)))
                            {
                                dgc = (DataGridViewComboBoxColumn)dataGridView1.Columns[dgcolumn.Name];
                                val = dgc.Items[int.Parse(objGetData.ToString())].ToString();
                            }
                        }
                    }
                    catch
                    {
                        val = "";
                        // 取得できないセルは入力不可にする
                        dataGridView1.Rows[rows].Cells[dgcolumn.Name].ReadOnly = true;
                        dataGridView1.Rows[rows].Cells[dgcolumn.Name].Style.BackColor = Color.DarkGray;
                    }
                    // The same text goes to both dispTable and sourceTable; a result other than
                    // CHECK_OK that throws nothing also stores "".
                    dispTable.Rows[rows][dgcolumn.DataPropertyName] = val;
                    sourceTable.Rows[rows][dgcolumn.DataPropertyName] = val;
                }
            }
        }

        /// <summary>
        /// 命令開始前チェック
        /// </summary>
        /// <returns>-1:項目チェックエラー 0:正常</returns>
        private int BeforeSelectCheck()
        {
            // Counts rows without a device (address "--") and rows whose target box is unchecked;
            // the target cell must hold a bool for the comparison to succeed.
            int iGridCount = remoteExecTable.Rows.Count;
            int iTargetNum = 0;
            int iNoneNum = 0;
            int iSelect = 0;
            for (int intIndex = 0; intIndex < iGridCount; intIndex++)
            {
                if (((string)remoteExecTable.Rows[intIndex]["IP_Address"]) == "--")
                {
                    iNoneNum++;
                    continue;
                }
                if (dataGridView2.Rows[intIndex].Cells["target"].Value.Equals(false))
                {
                    iTargetNum++;
                    continue;
                }
            }
            // Rejects the command only when every row is either without a device or unchecked, and
            // at least one row is unchecked. Example: 3 rows, 1 without a device, 2 unchecked
            // gives 1+2 = 3 with 2 > 0, so the message appears and -1 is returned. When every row
            // lacks a device, iTargetNum stays 0 and the method returns 0.
            if ((iNoneNum + iTargetNum) == iGridCount && iTargetNum > 0)
            {
                MessageBox.Show(Properties.Resources.MSG_FRMMAIN_BTN_UPDATE_NONE, Properties.Resources.IDS_FRM_MAIN_TEXT, MessageBoxButtons.OK);
                return -1;
            }
            return iSelect;
        }

        #region 更新
        /// <summary>
        /// 送信命令後更新処理
        /// <param name="execute_list">　更新対象　row</param>
        /// <returns>0:自動補正OFF 1:正常</returns>
        /// </summary>
        public int UpdateAfterProcess(List<int[]> execute_list)
        {
            // 自動補正がOFFの場合には、終了する
            if (!tsmiAutoTimeAdjustment.Checked)
            {
                // With automatic time adjustment unchecked in the menu, no device is contacted and
                // 0 is returned.
                return 0;
            }
            // 送信命令後からのWait
            DoEventSleep(settimeWaitTime, false);
            // 自動補正が必要なローを展開
            bool rs_flag = true;
            // Calls DoEventSleep with settimeWaitTime before any device is contacted.
            for (int jj = 0; jj < execute_list.Count; jj++)
            {
                // Only the first element of each execute_list entry is used, as the row index.
                int row = execute_list[jj][0];
                //　自動補正が不可能な場合は、スキップ
                if (CommandCheck(Command.TIME_ADJUSTMENT, row) < 0)
                {
                    rs_flag = false;
                    continue;
                }
                try
                {
                    // 機番より変数の設定
                    String IpAddress = (String)remoteExecTable.Rows[row]["IP_Address"];
                    // Every device is reached on the same fixed port, 2323.
                    int port_No = 2323;

                    // EPC
                    EPCControl EpcControl;

                    // EPC制御クラスのインスタンス化
                    EpcControl = new EPCControl(IpAddress, port_No);
                    // データ転送スレッド
                    EpcExecuteCom(EpcControl, Command.TIME_ADJUSTMENT, 0);

                    // 強制終了された
                    if (Cansel_Flag == true)
                        break;

                    // 命令結果を反映
                    remoteExecTable.Rows[row]["Check_Time_Lag"] = Properties.Resources.IDS_EQUO_TIME_CORRECT;
                    // On success the lag column shows the corrected text and its cell returns to
                    // white.
                    dataGridView2.Rows[row].Cells["ope_checkTimeLag"].Style.BackColor = System.Drawing.Color.White;
                }
                // ESレンジの例外の場合：ユーザーに分かるように文言を変えて、直接提示　
                catch (ESRemoteException exc)
                {
                    // Device errors update this row's error text, tooltip and colour, then the
                    // loop moves to the next row unless cancelled.
                    RowsRemoteExceptionSet_error(row, exc);

                    RowsRemoteExceptionSet_status(row, exc);

                    // 強制終了された
                    if (Cansel_Flag == true)
                        break;

                    Logger.ForDebug.Write(LogLevel.FatalError, "ESRemoteException", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                }
                // ESレンジ以外の場合：　プログラムエラーなので、Messageをそのまま提示 。アプリは続行。
                catch (Exception exc)
                {

                    // Any other error is shown in a message box, and the loop continues with the
                    // next row.
                    MessageBox.Show(exc.Message);
                    
                    // 強制終了された
                    if (Cansel_Flag == true)
                        break;

                    Logger.ForDebug.Write(LogLevel.FatalError, "UnknownException", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                }
            }
            // Returns 1 whether or not any row failed or the loop stopped on cancel.
            return 1;
        }
        #endregion

        #region 他スレッドからの画面更新指示を受けて 処理後更新

        /// <summary>
        /// For the restart command this always returns false, so errors during a restart never end
        /// the loop early; for other commands it returns the cancel flag.
        /// </summary>
        private bool isCanselOk(string com)
        {
            // 機器再起動は、キャンセルNG
            if (com == Properties.Resources.IDS_EQUO_CMD_RESTART)
                return false;

            return (Cansel_Flag);
        }
        // 送信命令後との機器の情報更新処理
        public int ExecuteAfterProcess(string com, int from_rows, int to_rows, List<int[]> execute_list)
        {
            // The wait before refreshing differs: restart uses restartWaitTime, while other
            // commands pass WM_APP_WPARA_DISP.
            int column_max = dataGridView2.ColumnCount;
            // 送信命令後からのWait
            if (com == Properties.Resources.IDS_EQUO_CMD_RESTART)
            {
                DoEventSleep(restartWaitTime, false);
            }
            else
            {
                DoEventSleep(WM_APP_WPARA_DISP, true);
            }

            // 強制終了された場合、ここまでに実行したところまで表示する
            if (Cansel_Flag == true){
                // A cancel during the wait resets every listed row to the NONE state and returns
                // 0.
                executeErrorProcess(execute_list, 0);
                return 0;
            }

            //　再起動の場合には、記録中になって更新できないので、実行が完了するまで、Retryする
            int retry_cnt = 1;
            if (com == Properties.Resources.IDS_EQUO_CMD_RESTART)
            {
                // Restart gets up to 3 refresh passes, and every other command gets one.
                retry_cnt = 3;
            }

            for (int retry = 0; retry < retry_cnt; retry++)
            {
                // ユーザーに分かるエラーであれば、Retryする
                int error_code = 0;
                // 送信命令後の機器から情報を取得し画面を更新(指令をを送ったRowのみ)
                int jj;
                // jj is declared outside the loop so its final value records how far the pass got;
                // a break leaves it at the interrupted row.
                for (jj = 0; jj < execute_list.Count; jj++)
                {
                    int row = execute_list[jj][0];
                    // コマンドありの場合のみ アドレスあり、データ取得OFFの場合データ取得 
                    if (!String.IsNullOrEmpty(com) && ((string)remoteExecTable.Rows[row]["Status"]) != Properties.Resources.IDS_EQUO_STATUS_NONE)
                    {
                        try
                        {
                            // 機番より変数の設定
                            String IpAddress = (String)remoteExecTable.Rows[row]["IP_Address"];
                            int port_No = 2323;

                            // EPC
                            EPCControl EpcControl;

                            // EPC制御クラスのインスタンス化
                            EpcControl = new EPCControl(IpAddress, port_No);
                            // データ転送スレッド
                            Exception catchException = null;
                            // Runs the device update on a worker thread with the same polling and
                            // rethrow pattern as EpcExecuteCom, but without setting the thread
                            // culture.
                            Thread thread = new Thread(delegate()
                            {
                                try
                                {
                                    EpcControl.UpDated();
                                }
                                catch (ESRemoteException exc)
                                {
                                    catchException = new ESRemoteException(exc.Message);
                                }
                                catch (Exception exc)
                                {
                                    catchException = new Exception(exc.Message);
                                }
                            });
                            thread.Start();
                            while (thread.IsAlive == true)
                            {
                                System.Threading.Thread.Sleep(100);
                                Application.DoEvents();
                            }
                            if (catchException != null)
                            {
                                throw catchException;
                            }
                            // 強制終了された
                            if (Cansel_Flag == true)
                                break;
                            // データの設定処理
                            RowsDataSet(row, dataGridView1.ColumnCount, column_max, EpcControl);
                        }
                        // ESレンジの例外の場合：ユーザーに分かるように文言を変えて、直接提示　
                        catch (ESRemoteException exc)
                        {
                            // Marks the pass for another try; the next pass goes through every
                            // listed row again, not only the failed ones.
                            error_code = 1;
                            
                            RowsRemoteExceptionSet_error(row, exc);

                            RowsRemoteExceptionSet_status(row, exc);
                            
                            if (isCanselOk(com))
                                break;

                            Logger.ForDebug.Write(LogLevel.FatalError, "ESRemoteException", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                        }
                        // ESレンジ以外の場合：　プログラムエラーなので、Messageをそのまま提示 。アプリは続行。
                        catch (Exception exc)
                        {

                            // General exceptions do not set error_code, so on their own they never
                            // cause a retry.
                            MessageBox.Show(exc.Message);
                            
                            if (isCanselOk(com))
                                break;

                            Logger.ForDebug.Write(LogLevel.FatalError, "UnknownException", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                        }
                    }
                }

                // Resets rows from position jj to the end. After a full pass jj equals
                // execute_list.Count, so nothing is reset; after a cancel break the interrupted
                // row and every row after it become NONE.
                executeErrorProcess(execute_list, jj);

                // リトライエラーなければ終了
                if (error_code == 0)
                    break;
                // リトライ中はWait
                if (retry_cnt != 1)
                {
                    // The wait between passes happens only for restart, and it also runs after the
                    // last failed pass.
                    DoEventSleep(WM_APP_WPARA_DEL, true);
                }
            }
            // Returns 1 after the passes, even if errors remained or a cancel broke a pass.
            return 1;
        }

        private void executeErrorProcess(List<int[]> execute_list, int from_row)
        {
            // from_row is a position in execute_list, not a grid row; each entry's first element
            // gives the grid row.
            for (int jj = from_row; jj < execute_list.Count; jj++)
            {
                int row = execute_list[jj][0];
                setRowNone(row);
            }
        }

        private void setRowNone(int row)
        {
            // Greys and locks the row in dataGridView1, then greys dataGridView2 and resets its
            // status texts through Grid2Clear.
            Grid1BackColorSet(row, 0, dataGridView1.ColumnCount, Properties.Resources.IDS_EQUO_STATUS_NONE);
            Grid2Clear(row, 0, this.dataGridView2.ColumnCount);
        }
        #endregion

        #region 機器状態共通処理
        /// <summary>
        /// 1面目のGridの背景色を設定する
        /// </summary>
        /// <param name="row_no">設定対象の行番号</param>
        /// <param name="from_column">設定を開始する列番号</param>
        /// <param name="to_column">設定を終了する列番号</param>
        /// <param name="status">更新するモードステータス</param>
        private void Grid1BackColorSet(int row_no, int from_column, int to_column ,string status)
        {
            // Four status groups set colour and editability. NONE locks both grids except the
            // target box and clears the error tooltip. TEST locks both rows including the target
            // box. The recording, FTP, settings and SD group locks only dataGridView1. Any status
            // outside these groups keeps the current read-only flags and paints white.
            Color col = Color.White;
            if (status == Properties.Resources.IDS_EQUO_STATUS_NONE)
            {
                this.dataGridView1.Rows[row_no].ReadOnly = true;
                this.dataGridView2.Rows[row_no].ReadOnly = true;
                this.dataGridView2.Rows[row_no].Cells["target"].ReadOnly = false;
                dataGridView2.Rows[row_no].Cells["ope_errorStatus"].ToolTipText = "";
                col = Color.DarkGray;
            }
            else if (status == Properties.Resources.IDS_EQUO_STATUS_TEST)
            {
                this.dataGridView1.Rows[row_no].ReadOnly = true;
                this.dataGridView2.Rows[row_no].ReadOnly = true;
                col = Color.DarkGray;
            }
            else if (   status == Properties.Resources.IDS_EQUO_STATUS_REC
                     || status == Properties.Resources.IDS_EQUO_STATUS_FTP
                     || status == Properties.Resources.IDS_EQUO_STATUS_KM_SETTINGS
                     || status == Properties.Resources.IDS_EQUO_STATUS_ACCESS_SD
                    )
            {
                this.dataGridView1.Rows[row_no].ReadOnly = true;
                this.dataGridView2.Rows[row_no].ReadOnly = false;
                this.dataGridView2.Rows[row_no].Cells["target"].ReadOnly = false;
                col = Color.DarkGray;
            }
            else if (   status == Properties.Resources.IDS_EQUO_STATUS_SETTING_KEY
                     || status == Properties.Resources.IDS_EQUO_STATUS_ERROR
                     || status == Properties.Resources.IDS_EQUO_STATUS_MONITOR
                    )
            {
                // The editable statuses need both grids populated; with either grid empty nothing
                // is changed for them.
                if ((this.dataGridView1.Rows.Count > 0) && (this.dataGridView2.Rows.Count > 0) ){
                    this.dataGridView1.Rows[row_no].ReadOnly = false;
                    this.dataGridView2.Rows[row_no].ReadOnly = false;
                    this.dataGridView2.Rows[row_no].Cells["target"].ReadOnly = false;
                    // 白色に戻す
                    col = Color.White;
                    // 全て背景色を設定する
                    for (int intj = from_column; intj < to_column; intj++)
                    {
                        // Whites columns from from_column up to but not including to_column,
                        // before the per-column model checks below grey some cells again.
                        this.dataGridView1.Rows[row_no].Cells[intj].Style.BackColor = col;
                    }
                    // 選択デバイスによりEPCクラスを取得
                    EpcModelId emIndex = (EpcModelId)(Int32.Parse(sourceTable.Rows[row_no]["Device_ID"].ToString()));
                    foreach (DataGridViewColumn dgcolumn in this.dataGridView1.Columns)
                    {
                        // チェック対象外の項目は、スキップ
                        if (dgcolumn.DataPropertyName == "No" || dgcolumn.DataPropertyName == "Device_Name" || 
                            dgcolumn.DataPropertyName == "Serial_No" || dgcolumn.DataPropertyName == "IP_Address")
                        {
                            continue;
                        }
                        IEpc iepc = EPCFactory.Instance.GetEPC(emIndex);
                        // As in isValidCell, an empty value tests only whether the model has this
                        // parameter; columns it lacks are greyed and locked.
                        Dictionary<string, object> retDict = iepc.CheckParam(dgcolumn.DataPropertyName, "", dataGridView1.Rows[row_no]);
                        if ((EPCFactory.ResultCode)retDict["RESULT"] == EPCFactory.ResultCode.CHECK_NONE)
                        {
                            this.dataGridView1.Rows[row_no].Cells[dgcolumn.Name].Style.BackColor = Color.DarkGray;
                            this.dataGridView1.Rows[row_no].Cells[dgcolumn.Name].ReadOnly = true;
                        }
                    }
                }
            }
            // The three editable statuses have already coloured their cells, so this final fill is
            // skipped for them to keep the per-column grey from being overwritten.
            if (   status != Properties.Resources.IDS_EQUO_STATUS_SETTING_KEY
                && status != Properties.Resources.IDS_EQUO_STATUS_ERROR
                && status != Properties.Resources.IDS_EQUO_STATUS_MONITOR
               )
            {
            // 全て背景色を設定する
            for (int intj = from_column; intj < to_column; intj++)
            {
                this.dataGridView1.Rows[row_no].Cells[intj].Style.BackColor = col;
                }
            }
        }

        /// <summary>
        /// 送信命令前にGridに選択された送信命令の結果や機器の状態を行ごとに表示する
        /// </summary>
        /// <param name="row_no">設定対象の行番号</param>
        /// <param name="EpcControl">EPC制御クラス</param>
        private void RowsStatusSet(int row_no, EPCControl EpcControl)
        {
            // 取得した内容で行記録内容を更新する
            if (ConvertModeStatusActToString(EpcControl.GetStatusAct()) != "")
            {
                remoteExecTable.Rows[row_no]["Status"] = ConvertModeStatusActToString(EpcControl.GetStatusAct());
                Grid1BackColorSet(row_no, 0, dataGridView1.ColumnCount, (string)remoteExecTable.Rows[row_no]["Status"]);
            }
            
            // The alarm cell turns red only for the alarm-occurred text; every other alarm value
            // shows white.
            remoteExecTable.Rows[row_no]["Alarm_Status"] = ConvertModeStatusAlarmToString(EpcControl.GetStatusAlarm());
            // アラーム発生の状況を比較する
            if (((string)remoteExecTable.Rows[row_no]["Alarm_Status"]) == Properties.Resources.IDS_EQUO_ALARM_OCCUR)
            {
                if (dataGridView2.Rows.Count > 0) {
                    this.dataGridView2.Rows[row_no].Cells["ope_alarmStatus"].Style.BackColor = Color.Red;
                }
            }
            else
            {
                if (dataGridView2.Rows.Count > 0) {
                    this.dataGridView2.Rows[row_no].Cells["ope_alarmStatus"].Style.BackColor = Color.White;
                }
            }
            
            remoteExecTable.Rows[row_no]["Check_Time_Lag"] = ConvertTimeStatusToString(EpcControl.GetTimeGap());
            if (dataGridView2.Rows.Count > 0)
            {
                    this.dataGridView2.Rows[row_no].Cells["ope_checkTimeLag"].Style.BackColor = Color.White;
            }

            // 取得したエラー状態を表示
            string errstr = errorcode_check(EpcControl.GetErrorCode());
            String[] errors = errstr.Split(new Char[] { ',' });
            remoteExecTable.Rows[row_no]["Error_Status"] = errors[0];
            if (((string)remoteExecTable.Rows[row_no]["Error_Status"]) != "")
            {
                if (dataGridView2.Rows.Count > 0)
                {
                    if (errors.Length > 1)
                    {
                        dataGridView2.Rows[row_no].Cells["ope_errorStatus"].ToolTipText = errors[1];
                    }
                    this.dataGridView2.Rows[row_no].Cells["ope_errorStatus"].Style.BackColor = Color.Red;
                }
            }
            else
            {
                if (dataGridView2.Rows.Count > 0)
                {
                    dataGridView2.Rows[row_no].Cells["ope_errorStatus"].ToolTipText = "";
                    this.dataGridView2.Rows[row_no].Cells["ope_errorStatus"].Style.BackColor = Color.White;
                }
            }

            // The recorded data count from the device is stored as is, with no conversion.
            remoteExecTable.Rows[row_no]["Recorded_Data_Count"] = EpcControl.GetDataCount();
        }

        /// <summary>
        ///送信命令前にGridに選択された送信命令の結果を行ごとに表示するの機器がエラー等
        /// </summary>
        /// <param name="row_no">設定対象の行番号</param>
        /// <param name="exc">ESRange Exception</param>
        private void RowsRemoteExceptionSet_error(int row_no, ESRemoteException exc)
        {
            // The exception message is mapped into the same "status,tooltip" form, and the status
            // part is trimmed.
            string errstr = Exception_check(exc.Message);
            String[] errors = errstr.Split(new Char[] { ',' });
            remoteExecTable.Rows[row_no]["Error_Status"] = errors[0].Trim();
            if (errors.Length > 1)
            {
                dataGridView2.Rows[row_no].Cells["ope_errorStatus"].ToolTipText = errors[1];
            }
            else
            {
                dataGridView2.Rows[row_no].Cells["ope_errorStatus"].ToolTipText = "";
            }
            // 判定できない場合は、時刻補正をNA設定とする
            if (((string)remoteExecTable.Rows[row_no]["Error_Status"]) == Properties.Resources.IDS_EQUO_TIME_GET_ERROR)
            {
                remoteExecTable.Rows[row_no]["Check_Time_Lag"] = Properties.Resources.IDS_EQUO_STATUS_NONE;
            }
            // アドレスから機器接続のエラーの場合は 先に画面を'--'設定して'err:接続エラー'を設定する。
            if (((string)remoteExecTable.Rows[row_no]["Error_Status"]) == Properties.Resources.IDS_EQUO_ERROR_COM)
            {
                setRowNone(row_no);
                remoteExecTable.Rows[row_no]["Error_Status"] = Properties.Resources.IDS_EQUO_ERROR_COM;
                if (errors.Length > 1)
                {
                    dataGridView2.Rows[row_no].Cells["ope_errorStatus"].ToolTipText = errors[1];
                }
            }
        }

        private void RowsRemoteExceptionSet_status(int row_no, ESRemoteException exc)
        {
            // Rows with status NONE get a grey error cell, and all other rows a red one. After a
            // connection error, setRowNone has already changed the status, so this call must run
            // after RowsRemoteExceptionSet_error.
            if (((string)remoteExecTable.Rows[row_no]["Status"]) == Properties.Resources.IDS_EQUO_STATUS_NONE)
            {
                this.dataGridView2.Rows[row_no].Cells["ope_errorStatus"].Style.BackColor = Color.DarkGray;
            }
            else
            {
                this.dataGridView2.Rows[row_no].Cells["ope_errorStatus"].Style.BackColor = Color.Red;
            }
        }


        #endregion
    }
}
