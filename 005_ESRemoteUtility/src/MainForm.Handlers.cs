/*
 * Drives the main window. At start-up, and again when ES Master reports that its client settings
 * closed, it reads the command port and starts a child ES Master if this process has none. It then
 * polls ES Master for the device list and loads it into three tables whose rows stay aligned with
 * the two grids by index. Rows for devices that pass isEpcPFDevice are read over EPCControl
 * through UpdateRows, which the status and read-settings buttons also use; the send button runs
 * its own per-row loop. Each of those buttons becomes a cancel button while busy, and a second
 * click sets Cansel_Flag, which the loops check between devices.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using ESRemoteEpcIF;
using ESRemoteUtility.Control;
using ESRemoteUtility.Properties;
using Util;

namespace ESRemoteUtility
{
    /// <summary>
    /// 起動・機器一覧・ボタンのイベント処理
    /// </summary>
    public partial class MainForm : Form
    {
        /// <summary>ESMport.iniがない場合のES Masterのコマンドポート。</summary>
        private const int DEFAULT_ESM_PORT = 9025;

        /// <summary>リモート実行タブの表（dataGridView2）。</summary>
        private DataTable remoteExecTable;
        /// <summary>パラメータ設定タブの表（dataGridView1）。列はグリッドの列順。</summary>
        private DataTable dispTable;
        /// <summary>機器から読んだ値（dispTableと同じ列 + Device_ID。読んでいない行のDevice_IDは0：どの機種でもない）。</summary>
        private DataTable sourceTable;
        /// <summary>編集開始前のdispTableの写し。</summary>
        private DataTable tempDispTable;

        /// <summary>
        /// Per-instance wait times, starting from the class constants of the same meaning.
        /// </summary>
        private int restartWaitTime = RESTART_WAIT_TIME;
        private int settimeWaitTime = SETTIME_WAIT_TIME;
        private int activeWaitTime = ACTIVE_WAIT_TIME;

        /// <summary>このツールが起動したES Master。</summary>
        private Process m_esmProcess;

        public MainForm()
        {
            // The tables below are built from the designer's grid columns, so they must be created
            // after InitializeComponent.
            InitializeComponent();
            ResourceSetting();

            remoteExecTable = NewTable(EXECUTE_TABLE_NAME, dataGridView2);
            dispTable = NewTable(PARAMETER_TABLE_NAME, dataGridView1);
            // Clone copies the schema only, so sourceTable starts empty with the same columns as
            // dispTable before Device_ID is appended.
            sourceTable = dispTable.Clone();
            // A row added with fewer values than columns gets "0" here, which the field comment
            // treats as no known model.
            sourceTable.Columns.Add(SourceItem.DEVICE_ID, typeof(string)).DefaultValue = "0";
            // Starts the pre-edit copy as an empty table with the same schema.
            tempDispTable = dispTable.Copy();

            // Turned off before DataSource is set so the grids bind only their designer columns by
            // DataPropertyName and add none of their own.
            dataGridView2.AutoGenerateColumns = false;
            dataGridView1.AutoGenerateColumns = false;
            dataGridView2.DataSource = remoteExecTable;
            dataGridView1.DataSource = dispTable;
        }

        /// <summary>
        /// グリッドの列（DataPropertyName）と同じ並びの文字列列を持つ表を作る。
        /// </summary>
        private static DataTable NewTable(string name, DataGridView grid)
        {
            DataTable table = new DataTable(name);
            foreach (DataGridViewColumn column in grid.Columns)
            {
                // Grid columns with no DataPropertyName get no table column, so table column
                // indexes can differ from grid column indexes.
                if (column.DataPropertyName != "")
                {
                    // Every column is a string defaulting to "", so a partly filled row never
                    // holds DBNull in these columns.
                    table.Columns.Add(column.DataPropertyName, typeof(string)).DefaultValue = "";
                }
            }
            return table;
        }

        private void MainForm_Load(object sender, EventArgs e)
        {
            setWindowStatus(MainFormWindowState.nodata);
        }

        /// <summary>
        /// 専用のES Masterを起動し（未起動の場合）、その機器一覧を表に載せて各機器の状態を読む。
        /// </summary>
        private void MainForm_Shown(object sender, EventArgs e)
        {
            LoadDeviceList();
        }

        /// <summary>
        /// 専用のES Masterを起動し（未起動の場合）、その機器一覧を表に載せ直して各機器の状態を読む。
        /// </summary>
        private void LoadDeviceList()
        {
            // All three tables are emptied first because this also runs when ES Master reports
            // that the client settings closed, not only at start-up.
            setWindowStatus(MainFormWindowState.loadingState);
            Cansel_Flag = false;
            remoteExecTable.Rows.Clear();
            dispTable.Rows.Clear();
            sourceTable.Rows.Clear();
            List<string[]> devices;
            try
            {
                m_ServerPort = ReadESMPort();
                ESMIF esm = new ESMIF(m_ServerPort);
                // A new ES Master is started only when no child of this process already runs one;
                // m_esmProcess keeps the process so FormClosed can stop it.
                if (!ChkExistChildProcess())
                {
                    m_esmProcess = esm.StartESM(Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FOLDER_ESM), FILENAME_ESM));
                }
                devices = GetDeviceList(esm);
            }
            catch (Exception exc)
            {
                Logger.ForDebug.Write(LogLevel.FatalError, "ESMIF", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                // Any failure in port reading, start-up or device listing leaves the tables empty
                // and the window in the no-data state.
                MessageBox.Show(exc.Message, Resources.IDS_FRM_MAIN_TEXT, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                setWindowStatus(MainFormWindowState.nodata);
                return;
            }
            if (devices.Count == 0)
            {
                setWindowStatus(MainFormWindowState.nodata);
                return;
            }

            List<int[]> rows = new List<int[]>();
            for (int i = 0; i < devices.Count; i++)
            {
                // The values fill the first four columns of each table by position: a 1-based row
                // number, then name, serial number and IP address as GetDeviceList returns them.
                object[] item = new object[] { (i + 1).ToString(), devices[i][0], devices[i][1], devices[i][2] };
                remoteExecTable.Rows.Add(item);
                dispTable.Rows.Add(item);
                sourceTable.Rows.Add(item);
                // Setting every check cell to false here keeps the later Value.Equals calls from
                // meeting a null value.
                dataGridView2.Rows[i].Cells["target"].Value = false;
                Grid2Clear(i, 0, dataGridView2.ColumnCount);
                Grid1BackColorSet(i, 0, dataGridView1.ColumnCount, Resources.IDS_EQUO_STATUS_NONE);
                if (isEpcPFDevice(i))
                {
                    // The second element is always 0 here; UpdateRows only reads the first.
                    rows.Add(new int[] { i, 0 });
                }
            }
            // Takes the just-loaded values as the pre-edit baseline for the parameter grid.
            tempDispTable = dispTable.Copy();

            UpdateRows(rows);
            // The parameter grid, not shown yet, loses its cell colours when it first appears: they are set again then.
            viewFlg = false;
            // Cleared again because UpdateRows may have stopped on a cancel request.
            Cansel_Flag = false;
            setWindowStatus(MainFormWindowState.remoteExecTabActive);
        }

        /// <summary>
        /// ESMport.ini（exeと同じフォルダ）の PORT=n からES Masterのコマンドポートを得る。
        /// </summary>
        private int ReadESMPort()
        {
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FILENAME_ESM_PORT);
            if (File.Exists(file))
            {
                // The first line that parses wins. For example, " port = 9100 " gives 9100, while
                // "PORT=9100=1" splits into three parts and is skipped.
                foreach (string line in File.ReadAllLines(file))
                {
                    string[] kv = line.Split('=');
                    int port;
                    if (kv.Length == 2 && kv[0].Trim().ToUpper() == "PORT" && int.TryParse(kv[1].Trim(), out port))
                    {
                        return port;
                    }
                }
            }
            // Reached when the file is missing or no line has a usable PORT value.
            return DEFAULT_ESM_PORT;
        }

        /// <summary>
        /// ES Masterのコマンド（:INFO:DEV?, :DEVINFO DEVn?）で機器一覧 {機器名, シリアル番号, IPアドレス} を得る。
        /// IP接続でない機器のIPアドレスは "--"。
        /// ES Masterは起動直後から応答するが、機器との接続が済むまでは0台と答えるので、TIMEOUT_CALL_ESMまで待つ。
        /// </summary>
        private List<string[]> GetDeviceList(ESMIF esm)
        {
            List<string[]> devices = new List<string[]>();
            DateTime start = DateTime.Now;
            while (true)
            {
                // The timeout is checked before each attempt, so the attempt made after
                // TIMEOUT_CALL_ESM has passed is the last one: it accepts a count of 0 or turns an
                // error into an exception.
                bool timeout = (DateTime.Now - start).TotalMilliseconds >= TIMEOUT_CALL_ESM;
                try
                {
                    esm.Connect(TIMEOUT_CMND);
                    // 応答は ":INFO:DEV <台数>"
                    string res = esm.SendCommand(CMD_INFO_DEV, TIMEOUT_CMND, RES_RETRY);
                    // The count is the text after the last space, so ":INFO:DEV 3" gives 3. Text
                    // that does not parse throws, and the catch below retries it like any other
                    // failure.
                    int count = int.Parse(res.Substring(res.LastIndexOf(' ') + 1));
                    if (count > 0 || timeout)
                    {
                        for (int n = 1; n <= count; n++)
                        {
                            // 応答は ":DEVINFO DEVn <NWNo> <機器名> <書式> <プロトコル> <IP> <IPポート> <USBポート> <CH数> <COM> <シリアル番号>"
                            // （数値は16進）。機器名は空白を含みうるので、後ろの項目から数える。
                            string[] f = esm.SendCommand(string.Format(CMD_DEV_INFO, n), TIMEOUT_CMND, RES_RETRY).Split(' ');
                            int last = f.Length - 1;
                            // The prefix ":DEVINFO", "DEVn" and NWNo takes three fields and eight
                            // fields follow the name, so the name spans last - 10 fields from
                            // index 3. For example, a two-word name gives 13 fields, last = 12,
                            // and 2 name fields.
                            string name = string.Join(" ", f, 3, last - 10);
                            // A protocol field (hex) of 0 means an IP connection, so the IP field
                            // is used; any other value shows "--".
                            string ip = (Convert.ToInt32(f[last - 6], 16) == 0) ? f[last - 5] : "--";
                            devices.Add(new string[] { name, f[last], ip });
                        }
                        return devices;
                    }
                }
                catch (Exception)
                {
                    if (timeout)
                    {
                        throw new Exception(Resources.EXC_ESMIF_SEND_CMD_ERR);
                    }
                }
                finally
                {
                    // The connection is closed after every attempt, successful or not, so each
                    // retry reconnects from scratch.
                    esm.Close();
                }
                // The pause between retries goes through DoEventSleep, so the window keeps
                // handling messages while it waits.
                DoEventSleep(5, false);
            }
        }

        /// <summary>
        /// このプロセスが起動したES Master（子プロセス）があるか、プロセスのスナップショットで調べる。
        /// </summary>
        private bool ChkExistChildProcess()
        {
            bool exist = false;
            int self = (int)GetCurrentProcessId();
            // The snapshot lists every process; a match needs both this process as parent and the
            // ES Master file name, compared without regard to case.
            int snapshot = (int)CreateToolhelp32Snapshot(TH32CS_SNAPPROCESS, 0);
            PROCESSENTRY32 entry = new PROCESSENTRY32();
            entry.dwSize = SIZEOF_PROCESSENTRY32;
            for (bool ok = Process32First(snapshot, ref entry); ok; ok = Process32Next(snapshot, ref entry))
            {
                if (entry.th32ParentProcessID == self && string.Compare(entry.szExeFile, FILENAME_ESM, true) == 0)
                {
                    exist = true;
                    break;
                }
            }
            // The snapshot handle is closed whether or not a match was found.
            CloseHandle(snapshot);
            return exist;
        }

        /// <summary>
        /// ES Masterからの応答（0x8136）を受ける。wParamが WM_APP_WPARA_DISP ならクライアント設定が開かれたので
        /// 画面を戻し、WM_APP_WPARA_DEL ならクライアント設定が閉じられたので機器一覧を読み直す（機器が変わり得る）。
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 0x8136)
            {
                if ((int)m.WParam == WM_APP_WPARA_DISP)
                {
                    // Only the display notice sets m_blnCall and brings this window forward.
                    m_blnCall = true;
                    this.Activate();
                    setWindowStatus(MainFormWindowState.remoteExecTabActive);
                }
                else if ((int)m.WParam == WM_APP_WPARA_DEL)
                {
                    LoadDeviceList();
                }
            }
            // Every message, including 0x8136, still goes to the base handler.
            base.WndProc(ref m);
        }

        /// <summary>
        /// ES Masterのウィンドウへメッセージを投函する。
        /// </summary>
        private void SendMessageToESM(int msg, int wParam, int lParam)
        {
            // The message and parameters are stored in fields before posting. PostMessage returns
            // without waiting, and the window is found by its title ESM_NAME.
            sndMsg = msg;
            sndPara1 = wParam;
            sndPara2 = lParam;
            PostMessage(FindWindow(null, ESM_NAME), (uint)sndMsg, sndPara1, sndPara2);
        }

        /// <summary>
        /// 指定行の機器の状態と設定値を読み、両方の表に反映する。
        /// </summary>
        /// <param name="rows">対象の行（各要素の0番目が行番号）</param>
        private void UpdateRows(List<int[]> rows)
        {
            foreach (int[] r in rows)
            {
                int row = r[0];
                try
                {
                    // Each device is reached at its table IP address on the fixed port 2323.
                    EPCControl EpcControl = new EPCControl((string)remoteExecTable.Rows[row]["IP_Address"], 2323);
                    EpcExecuteCom(EpcControl, Command.UPDATE, 0);
                    // A cancel request seen right after the read stops the loop before this row's
                    // values are written to the tables.
                    if (Cansel_Flag == true)
                        break;
                    RowsDataSet(row, dataGridView1.ColumnCount, dataGridView2.ColumnCount, EpcControl);
                }
                catch (ESRemoteException exc)
                {
                    // Device errors are written into the row and the loop goes on to the next
                    // device. Other exceptions show a message box and also continue.
                    RowsRemoteExceptionSet_error(row, exc);
                    RowsRemoteExceptionSet_status(row, exc);
                    Logger.ForDebug.Write(LogLevel.FatalError, "ESRemoteException", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message);
                    Logger.ForDebug.Write(LogLevel.FatalError, "UnknownException", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                }
                if (Cansel_Flag == true)
                    break;
            }
        }

        /// <summary>
        /// 「状態更新」：チェックした機器の状態を読む。実行中はキャンセルボタンになる。
        /// </summary>
        private void btnUpdateStatus_Click(object sender, EventArgs e)
        {
            // While a run is in progress the button shows the cancel label, so a click only sets
            // the flag, which the running loop checks between devices.
            if (btnUpdateStatus.Text == Resources.IDS_FRM_MAIN_BTN_CANCEL)
            {
                setWindowStatus(MainFormWindowState.remoteCanseling);
                Cansel_Flag = true;
                return;
            }
            // EndEdit commits a pending checkbox edit so the check cells read below hold the
            // latest state.
            dataGridView2.EndEdit();
            if (BeforeSelectCheck() < 0)
            {
                return;
            }
            Cansel_Flag = false;
            setWindowStatus(MainFormWindowState.loadingState);
            List<int[]> rows = new List<int[]>();
            for (int i = 0; i < remoteExecTable.Rows.Count; i++)
            {
                if (isEpcPFDevice(i) && dataGridView2.Rows[i].Cells["target"].Value.Equals(true))
                {
                    rows.Add(new int[] { i, 0 });
                }
            }
            UpdateRows(rows);
            // Errors are reported only when the run was not cancelled.
            if (!Cansel_Flag)
            {
                ErrorMessageProc(Command.UPDATE, rows);
            }
            Cansel_Flag = false;
            setWindowStatus(MainFormWindowState.remoteExecTabActive);
        }

        /// <summary>
        /// 「全選択」
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            dataGridView2.EndEdit();
            foreach (DataGridViewRow row in dataGridView2.Rows)
            {
                row.Cells["target"].Value = true;
            }
        }

        /// <summary>
        /// 「全解除」
        /// </summary>
        private void btnCancelAll_Click(object sender, EventArgs e)
        {
            dataGridView2.EndEdit();
            foreach (DataGridViewRow row in dataGridView2.Rows)
            {
                row.Cells["target"].Value = false;
            }
        }

        /// <summary>
        /// 「送信」：選んだコマンドをチェックした機器に送り、結果を読み直す。実行中はキャンセルボタンになる。
        /// コマンド欄の項目の並び（未選択, 記録開始, 記録停止, SD書き出し, アラーム解除, エラー解除, 時刻合わせ, 再起動, KMXモード変更）は Command の並びと同じ。
        /// </summary>
        private void btnSend_Click(object sender, EventArgs e)
        {
            if (btnSend.Text == Resources.IDS_FRM_MAIN_BTN_CANCEL)
            {
                setWindowStatus(MainFormWindowState.remoteCanseling);
                Cansel_Flag = true;
                return;
            }
            dataGridView2.EndEdit();
            // The command is taken from the combo box's selected index, so the item order must
            // match Command.
            Command cmd = (Command)cmbCommand.SelectedIndex;
            string com = (string)cmbCommand.SelectedItem;
            int cmdData;
            if (BeforeCommandCheck(cmd, out cmdData) < 0)
            {
                return;
            }
            Cansel_Flag = false;
            setWindowStatus(MainFormWindowState.remoteExecuting);

            List<int[]> execute_list = new List<int[]>();
            for (int row = 0; row < remoteExecTable.Rows.Count; row++)
            {
                // A row is skipped when it is not a matching device, when it is unchecked, or when
                // CommandCheck rejects this command for it.
                if (!isEpcPFDevice(row) || dataGridView2.Rows[row].Cells["target"].Value.Equals(false) || CommandCheck(cmd, row) < 0)
                {
                    continue;
                }
                execute_list.Add(new int[] { row, 0 });
                try
                {
                    EPCControl EpcControl = new EPCControl((string)remoteExecTable.Rows[row]["IP_Address"], 2323);
                    EpcExecuteCom(EpcControl, cmd, cmdData);
                    // A successful send clears any error left in the row by an earlier run.
                    remoteExecTable.Rows[row]["Error_Status"] = "";
                }
                catch (ESRemoteException exc)
                {
                    RowsRemoteExceptionSet_error(row, exc);
                    RowsRemoteExceptionSet_status(row, exc);
                    Logger.ForDebug.Write(LogLevel.FatalError, "ESRemoteException", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message);
                    Logger.ForDebug.Write(LogLevel.FatalError, "UnknownException", "MESSAGE:{0}, STACK:{1}", exc.Message, exc.StackTrace);
                }
                // isCanselOk decides, using the command's text, whether to stop after this device.
                if (isCanselOk(com))
                    break;
            }

            // Errors are reported even after a cancel, for the rows sent before the stop.
            ErrorMessageProc(cmd, execute_list);
            // The rows are read back only when ExecuteAfterProcess returns a positive value and no
            // cancel is pending.
            if (ExecuteAfterProcess(com, 0, execute_list.Count, execute_list) > 0 && !Cansel_Flag)
            {
                UpdateAfterProcess(execute_list);
            }
            Cansel_Flag = false;
            setWindowStatus(MainFormWindowState.remoteExecTabActive);
        }

        /// <summary>
        /// 「設定読込」：状態の分かっている機器の設定値を読む。実行中はキャンセルボタンになる。
        /// </summary>
        private void btnReadSettings_Click(object sender, EventArgs e)
        {
            if (btnReadSettings.Text == Resources.IDS_FRM_MAIN_BTN_CANCEL)
            {
                setWindowStatus(MainFormWindowState.parameterCanseling);
                Cansel_Flag = true;
                return;
            }
            dataGridView1.EndEdit();
            // 書き込んでいない変更があれば、破棄してよいか確認する
            if (0 < getValidRowCount(Resources.IDS_FRM_MAIN_TABPAGE_BTN_READ)
                && DialogResult.No == MessageBox.Show(Resources.MSG_FRMMAIN_BTN_SETREAD_CHECK, Resources.IDS_FRM_MAIN_TEXT,
                                                      MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1))
            {
                return;
            }
            Cansel_Flag = false;
            setWindowStatus(MainFormWindowState.loadingParameter);
            List<int[]> rows = new List<int[]>();
            for (int i = 0; i < remoteExecTable.Rows.Count; i++)
            {
                if (isReadableRow(i))
                {
                    rows.Add(new int[] { i, 0 });
                }
            }
            UpdateRows(rows);
            // The values just read become the new pre-edit copy.
            tempDispTable = dispTable.Copy();
            Cansel_Flag = false;
            setWindowStatus(MainFormWindowState.parameterSettingsActive);
        }

        /// <summary>
        /// 処理中は終了しない。それ以外は終了してよいか確認する。
        /// </summary>
        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only closing by the user is checked; closing for any other reason is not asked about
            // or blocked.
            if (e.CloseReason != CloseReason.UserClosing)
            {
                return;
            }
            // Closing is blocked in any of these busy states; in every other state the user is
            // asked to confirm.
            if (thisFormStatus == MainFormWindowState.loadingState ||
                thisFormStatus == MainFormWindowState.remoteExecuting ||
                thisFormStatus == MainFormWindowState.remoteCanseling ||
                thisFormStatus == MainFormWindowState.loadingParameter ||
                thisFormStatus == MainFormWindowState.settingParameter ||
                thisFormStatus == MainFormWindowState.parameterCanseling ||
                thisFormStatus == MainFormWindowState.disableAll)
            {
                MessageBox.Show(Resources.MSG_FRMMAIN_END_ERR, Resources.IDS_FRM_MAIN_TEXT, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                e.Cancel = true;
                return;
            }
            if (DialogResult.No == MessageBox.Show(Resources.MSG_FRMMAIN_END_CHECK, Resources.IDS_FRM_MAIN_TEXT,
                                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1))
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// 起動したES Masterを終了させる。
        /// </summary>
        private void MainForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Only the ES Master held in m_esmProcess is stopped, and only if it is still running.
            // The wait is capped at 5000 ms so closing cannot hang.
            if (m_esmProcess != null && !m_esmProcess.HasExited)
            {
                m_esmProcess.Kill();
                m_esmProcess.WaitForExit(5000);
            }
        }
    }
}
