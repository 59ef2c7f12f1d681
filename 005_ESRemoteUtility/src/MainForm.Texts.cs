/*
 * Builds the main form's user-facing texts and checks grid edits. mnuCnctSetting_Proc sends a
 * message to another window, then polls a shared flag until a reply arrives or about 3 seconds
 * pass. ParameterErrorCheck runs each selected cell in one grid column through its device's
 * CheckParam and writes the normalized value back. Failed cells go back to their sourceTable
 * values and are colored by whether they differ from that table. The Convert* and *_check helpers
 * map device codes, statuses and column captions to resource strings or column names.
 * ResourceSetting fills the combo-box item lists whose positions ParameterErrorCheck uses as
 * numeric values.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using System.Runtime.InteropServices;
using System.Drawing;
using ESRemoteEpcIF;
using Util;

namespace ESRemoteUtility{
	/// <summary>
	/// Class representing the main screen CONFIG
	/// </summary>
	public partial class MainForm : System.Windows.Forms.Form{

		//========================================================================
		/// <summary>
		/// Enumerated parameter when transitioning window state on the main screen
		/// </summary>
		private enum MainFormWindowState{
			/// <summary>
			/// Passed to setWindowStatus to choose which controls can be used; mnuCnctSetting_Proc
			/// uses disableAll while it waits and remoteExecTabActive after a timeout.
			/// </summary>
			loadingState,					/// <summary>State while still loading on the main screen</summary>
			remoteExecTabActive,			/// <summary>State that the remote execution tab is active</summary>
			remoteExecuting,				/// <summary>Status during execution of remote execution</summary>
			remoteCanseling,				/// <summary>State during removal</summary>
			loadingParameter,				/// <summary>State while loading parameters from the device</summary>
			parameterSettingsActive,		/// <summary>Status Parameter settings tab is active</summary>
			settingParameter,				/// <summary>Status during setting parameters</summary>
			parameterCanseling,				/// <summary>Status during removal of the parameter setting process</summary>
			nodata,							/// <summary>Status with no device registered</summary>
			disableAll,						/// <summary>Status for disabling all operations</summary>
		};
		//========================================================================
		/// <summary>
		/// Enumerated parameters for resident mode of dLight
		/// </summary>
		private enum EN_RES_MODE {
			/// <summary>
			/// Two positions only, so RES_OFF has the underlying value 0 and RES_ON has 1.
			/// </summary>
			RES_OFF,			/// <summary>Resident mode of dLight "OFF" position</summary>
			RES_ON,				/// <summary>Resident mode of dLight "ON" position</summary>
		};
		//========================================================================
	
		/// <summary>
		/// For processing Process32First etc.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
		 public struct PROCESSENTRY32 {
		        /// <summary>
		        /// The fields are marshalled in declaration order with ANSI strings, matching the
		        /// ToolHelp PROCESSENTRY32 layout; dwSize must hold the marshalled size of this
		        /// struct before the first Process32First call.
		        /// </summary>
		        public int dwSize;
		        public int cntUsage;
		        public int th32ProcessID;
		        public int th32DefaultHeapID;
		        public int th32ModuleID;
		        public int cntThreads;
		        public int th32ParentProcessID;
		        public int pcPriClassBase;
		        public int dwFlags;
		        /// <summary>
		        /// The executable name is an inline buffer of MAX_PATH (260) characters rather than
		        /// a pointer.
		        /// </summary>
		        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
				public string szExeFile;
		}

		/// <summary>
		/// Delegate used for enumerating windows.
		/// Describes the processing function for each window handle.
		/// </summary>
		/// <param name="hwnd">Window handle</param>
		/// <param name="lParam">User-defined application data</param>
		/// <returns>True to continue enumeration, false to stop enumeration</returns>
		public delegate bool EnumWindowsProcDelegate(int hwnd, int lParam);

		/// <summary>
		/// メニュー「接続設定」
		/// </summary>
		/// <param name="wmMessage">送信するメッセージ</param>
		protected void mnuCnctSetting_Proc(int wmMessage){
			//送信先メインフォーム存在判定
			if(!ChkExistChildProcess()){
				//メインフォーム存在しない場合は終了
				MessageBox.Show(Properties.Resources.MSG_FRMMAIN_ESM_START_ERR,Properties.Resources.IDS_FRM_MAIN_TEXT, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				// When the target process is absent, nothing is sent and the window state is left
				// as it was.
				return;
			}

			//メインフォームのウィンドウハンドル取得
			int		tgtHwnd = (int)FindWindow(null, this.Text);

			//対象ウィンドウに対してメッセージ送信
			this.SendMessageToESM(0x812C,//送信するメッセージ
									wmMessage,
									tgtHwnd
									);
			//メイン画面を操作できないように、ボタンを押下不可にする
			setWindowStatus(MainFormWindowState.disableAll);
			// The reply handler elsewhere sets this flag to true; it is cleared here, and the loop
			// below polls it to end the wait.
			m_blnCall = false;
			//遷移開始時間取得
			DateTime	startTime = DateTime.Now;
			//処理後はコールバックが呼び出されるまで待機
			while(true){
				// Each pass sleeps first, then checks the flag, then checks the elapsed time, so a
				// reply is noticed at most one sleep interval late.
				Thread.Sleep(WM_APP_WPARA_DISP);
				//送信先から結果受信
				if(m_blnCall){
					//コールバック受信にて表示
					break;
				}
				// Ticks are 100 ns, so 30,000,000 ticks divided by 10,000 per millisecond gives
				// 3000 and triggers the timeout; Abs keeps the gap positive if the clock is set
				// back.
				long gap = Math.Abs(DateTime.Now.Ticks - startTime.Ticks) / TimeSpan.TicksPerMillisecond;
				//待ちタイムアウト
				if(gap >= 3000){
					// The controls are only re-enabled here on timeout; on the success path this
					// method leaves the disableAll state in place.
					setWindowStatus(MainFormWindowState.remoteExecTabActive);
					MessageBox.Show(Properties.Resources.MSG_FRMMAIN_ESM_DISP_ERR,Properties.Resources.IDS_FRM_MAIN_TEXT, MessageBoxButtons.OK, MessageBoxIcon.Warning);
					break;
				}
				// Pumps the UI message queue so the reply can be handled on this same thread while
				// the loop holds it; without it, m_blnCall could not change during the wait.
				Application.DoEvents();
			}
		}

		/*****************************/
		/* 画面パーツの操作 */
		/***************************/
		/// <summary>
		/// 設定値のエラーがないかチェックする
		/// </summary>
		private void ParameterErrorCheck(int column)
		{
			// Each failed row is stored as {row index as text, value from sourceTable}, and the
			// rows are reverted after the loop.
			List<string[]> fix_value = new List<string[]>();
			// Overwritten by each failing row, so the single dialog shows only the message of the
			// last failure.
			String message = "";

			for(int i = 0; i < this.dataGridView1.Rows.Count; i++)
			{
				// Only cells selected in this column and accepted by isValidCell (result >= 0) are
				// checked; other rows keep their values and colors.
				if(this.dataGridView1[column, i].Selected && isValidCell(i, column) >= 0)
				{
					// The device ID comes from sourceTable and picks which IEpc implementation
					// validates the value.
					EpcModelId deviceId = (EpcModelId)int.Parse(this.sourceTable.Rows[i]["Device_ID"].ToString());
					// The check key is the dispTable column name, whereas isValidData uses the
					// grid column's DataPropertyName.
					string column_name = this.dispTable.Columns[column].ColumnName;
					string data = this.dispTable.Rows[i][column].ToString();

					Type type = this.dataGridView1.Columns[column].GetType();
					DataGridViewComboBoxColumn cbc = new DataGridViewComboBoxColumn();
					int index;
					// For combo-box columns the displayed text becomes its position in Items, e.g.
					// the third entry becomes "2"; text that is not in Items gives "-1".
					if(type.Equals(typeof(DataGridViewComboBoxColumn)))
					{
						cbc = (DataGridViewComboBoxColumn)this.dataGridView1.Columns[column];
						index = cbc.Items.IndexOf(this.dispTable.Rows[i][column].ToString());
						data = index.ToString();
					}

					// CheckParam returns a dictionary with "RESULT", and with "VALUE" on success
					// or "MESSAGE" on failure.
					IEpc epc = EPCFactory.Instance.GetEPC(deviceId);
					Dictionary<string, object> ret = epc.CheckParam(column_name, data, this.dataGridView1.Rows[i]);
					if((EPCFactory.ResultCode)ret["RESULT"] == EPCFactory.ResultCode.CHECK_OK)
					{
						// The checker may normalize the value; for combo columns "VALUE" is an
						// index string, which is turned back into the item text at that position.
						data = (string)ret["VALUE"];
						if(type.Equals(typeof(DataGridViewComboBoxColumn)))
						{
							data = cbc.Items[int.Parse((string)ret["VALUE"])].ToString();
						}
						this.dispTable.Rows[i][column] = data;

						// コンボ列データ変更されていれば色変更
						if((string)sourceTable.Rows[i][column] != (string)this.dispTable.Rows[i][column])
						{
							// Both operands are typed string, so != compares text; the orange fill
							// marks a value that differs from sourceTable, and white marks one
							// equal to it.
							this.dataGridView1[column, i].Style.BackColor = Color.FromArgb(255, 204, 153);
						}
						else
						{
							this.dataGridView1[column, i].Style.BackColor = Color.White;
						}
					}
					else
					{
						// The row is recorded instead of being written back, so the invalid text
						// stays in dispTable until the revert below.
						string[] tmp = new string[2];
						tmp[0] = i.ToString();
						tmp[1] = this.sourceTable.Rows[i][column].ToString();
						fix_value.Add(tmp);
						message = (string)ret["MESSAGE"];
					}
				}
			}

			// One dialog is shown no matter how many rows failed, and it is shown only after every
			// selected row has been checked.
			if(fix_value.Count != 0)
			{
				MessageBox.Show(message, Properties.Resources.IDS_FRM_MAIN_TEXT, MessageBoxButtons.OK);

				// エラー行は設定値を現在値に戻す
				for(int i = 0; i < fix_value.Count; i++)
				{
					int row = int.Parse(fix_value[i][0]);
					// After the revert the two values are equal, so the color test below paints
					// the failed cell white.
					this.dispTable.Rows[row][column] = this.sourceTable.Rows[row][column];

					// コンボ列データ変更されていれば色変更
					if((string)sourceTable.Rows[row][column] != (string)this.dispTable.Rows[row][column])
					{
						this.dataGridView1[column, row].Style.BackColor = Color.FromArgb(255, 204, 153);
					}
					else
					{
						this.dataGridView1[column, row].Style.BackColor = Color.White;
					}
				}
			}

		}

		/*****************************/
		/* データの処理 */
		/***************************/
		/// <summary>
		/// 行・列のずれをチェックする
		/// </summary>
		private bool isValidData(int row, int column, string data)
		{
			// Only validates: nothing in the tables or the grid is changed, and any result other
			// than CHECK_OK gives false.
			bool ret = false;

			EpcModelId deviceId = (EpcModelId)int.Parse(this.sourceTable.Rows[row]["Device_ID"].ToString());
			// DataPropertyName is the bound table column, so the key passed to CheckParam does not
			// depend on the caption language.
			string column_name = this.dataGridView1.Columns[column].DataPropertyName;

			IEpc epc = EPCFactory.Instance.GetEPC(deviceId);
			Dictionary<string, object> check = epc.CheckParam(column_name, data, this.dataGridView1.Rows[row]);
			if((EPCFactory.ResultCode)check["RESULT"] == EPCFactory.ResultCode.CHECK_OK)
			{
				ret = true;
			}

			return ret;
		}

		/// <summary>
		/// 指定行のデバイスがEPC PFかどうかを判定する
		/// </summary>
		private bool isEpcPFDevice(int row_no)
		{
			// 有線デバイスの場合
			if((string)remoteExecTable.Rows[(int)row_no]["IP_Address"] == "--"){
				// A row whose IP_Address is exactly "--" is treated as not an EPC PF device; any
				// other text counts as one.
				return false;
			}
			return true;
		}

		/// <summary>
		/// dispTableのコピーを保持する
		/// </summary>
		private void copyDispTable()
		{
			// DataTable.Copy duplicates both the schema and the rows, so later edits to dispTable
			// do not change tempDispTable.
			tempDispTable = this.dispTable.Copy();
		}

		/*
		 * エラーコードから、エラー内容のチェックを行う
		 * 引数：error：エラーコードを含む文字列
		 * 返値：エラー文字列
		 */
		private string Exception_check(String error)
		{
			// A null input yields an empty string, not an exception.
			if (error == null)
				return "";

			string ret_str = ""; // 返値用文字列

			// For example, "16,8192" splits into two parts, while a plain message without commas
			// gives one part.
			string[] res = error.Split(','); //半角カンマ文字でエラー文字列を分割
			int code_check = res.Length; //分割した際に数が一つならCOM以外の処理、二つなら直接エラーコード処理

			// エラーコードが一つの場合(COMエラー or 出力済みのメッセージ)
			if (code_check == 1)
			{ 
				// The trimmed text is compared with the COM error resource; on a match, the
				// explanation is appended to the untrimmed input.
				if (error.Trim() == Properties.Resources.IDS_EQUO_ERROR_COM)
				{
					error += Properties.Resources.IDS_MSG_COM_ERR;
				}
				return error;
			}

			// エラーコードが二つの場合(文字-数字の二つが形成されている)
			int errcode = int.Parse(res[0]); // 先頭のエラーコード
			
			switch (errcode)
			{
				// 詳細コードのエラーは文字列なし
				case 0x0000:
				// These are the same values errorcode_check maps to detail texts; here they
				// produce an empty string.
				case 0x1100:
				case 0x2000:
				case 0x3000:
				case 0x3001:
				case 0x3002:
				case 0x3003:
				case 0x4000:
				case 0x4001:
				case 0x5000:
				case 0x5001:
				case 0x5002:
				case 0x5003:
				case 0x5100:
				case 0x5101:
				case 0x8100:
				case 0x8101:
				case 0x8102:
				case 0x8103:
				case 0x8104:
					break;
				// Each known code returns its message resource followed by its _NOTE resource.
				case 0x01:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR01 + Properties.Resources.IDS_MSG_EQUO_ERR01_NOTE;
					break;
				case 0x02:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR02 + Properties.Resources.IDS_MSG_EQUO_ERR02_NOTE;
					break;
				case 0x03:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR03 + Properties.Resources.IDS_MSG_EQUO_ERR03_NOTE;
					break;
				case 0x04:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR04 + Properties.Resources.IDS_MSG_EQUO_ERR04_NOTE;
					break;
				case 0x05:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR05 + Properties.Resources.IDS_MSG_EQUO_ERR05_NOTE;
					break;
				case 0x06:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR06 + Properties.Resources.IDS_MSG_EQUO_ERR06_NOTE;
					break;
				case 0x07:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR07 + Properties.Resources.IDS_MSG_EQUO_ERR07_NOTE;
					break;
				case 0x08:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR08 + Properties.Resources.IDS_MSG_EQUO_ERR08_NOTE;
					break;
				case 0x09:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR09 + Properties.Resources.IDS_MSG_EQUO_ERR09_NOTE;
					break;
				case 0x0A:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR0A + Properties.Resources.IDS_MSG_EQUO_ERR0A_NOTE;
					break;
				case 0x0B:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR0B + Properties.Resources.IDS_MSG_EQUO_ERR0B_NOTE;
					break;
				case 0x10:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR10 + Properties.Resources.IDS_MSG_EQUO_ERR10_NOTE;
					break;
				case 0x11:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR11 + Properties.Resources.IDS_MSG_EQUO_ERR11_NOTE;
					break;
				case 0x20:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR20 + Properties.Resources.IDS_MSG_EQUO_ERR20_NOTE;
					break;
				case 0x21:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR21 + Properties.Resources.IDS_MSG_EQUO_ERR21_NOTE;
					break;
				case 0x22:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR22 + Properties.Resources.IDS_MSG_EQUO_ERR22_NOTE;
					break;
				case 0x23:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR23 + Properties.Resources.IDS_MSG_EQUO_ERR23_NOTE;
					break;
				case 0x24:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR24 + Properties.Resources.IDS_MSG_EQUO_ERR24_NOTE;
					break;
				case 0x25:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR25 + Properties.Resources.IDS_MSG_EQUO_ERR25_NOTE;
					break;
				case 0x26:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR26 + Properties.Resources.IDS_MSG_EQUO_ERR26_NOTE;
					break;
				case 0x80:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR80 + Properties.Resources.IDS_MSG_EQUO_ERR80_NOTE;
					break;
				case 0x81:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR81 + Properties.Resources.IDS_MSG_EQUO_ERR81_NOTE;
					break;
				case 0x82:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR82 + Properties.Resources.IDS_MSG_EQUO_ERR82_NOTE;
					break;
				case 0x83:
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERR83 + Properties.Resources.IDS_MSG_EQUO_ERR83_NOTE;
					break;
				default:
					// Any code not listed, e.g. 0x30, gets the generic ERRxx text.
					ret_str = Properties.Resources.IDS_MSG_EQUO_ERRxx + Properties.Resources.IDS_MSG_EQUO_ERRxx_NOTE;
					break;
			}
			return ret_str;
		}

		/*
		 * エラーコードから、エラー詳細が何かを調べる
		 * 引数：e_code エラーコード
		 * 返値：編集したエラーメッセージ
		 */
		private string errorcode_check(int e_code)
		{
			// Maps a detail code on its own; it has no string parsing and so no parse exception.
			string errorcode = ""; //返値用文字列

			switch (e_code)
			{
				case 0x0000:
					// A code of 0 means no detail, so an empty string is returned.
					break;
				case 0x1100:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR1100 + Properties.Resources.IDS_MSG_EQUO_ERR1100_NOTE;
					break;
				case 0x2000:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR2000 + Properties.Resources.IDS_MSG_EQUO_ERR2000_NOTE;
					break;
				case 0x3000:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR3000 + Properties.Resources.IDS_MSG_EQUO_ERR3000_NOTE;
					break;
				case 0x3001:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR3001 + Properties.Resources.IDS_MSG_EQUO_ERR3001_NOTE;
					break;
				case 0x3002:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR3002 + Properties.Resources.IDS_MSG_EQUO_ERR3002_NOTE;
					break;
				case 0x3003:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR3003 + Properties.Resources.IDS_MSG_EQUO_ERR3003_NOTE;
					break;
				case 0x4000:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR4000 + Properties.Resources.IDS_MSG_EQUO_ERR4000_NOTE;
					break;
				case 0x4001:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR4001 + Properties.Resources.IDS_MSG_EQUO_ERR4001_NOTE;
					break;
				case 0x5000:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR5000 + Properties.Resources.IDS_MSG_EQUO_ERR5000_NOTE;
					break;
				case 0x5001:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR5001 + Properties.Resources.IDS_MSG_EQUO_ERR5001_NOTE;
					break;
				case 0x5002:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR5002 + Properties.Resources.IDS_MSG_EQUO_ERR5002_NOTE;
					break;
				case 0x5003:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR5003 + Properties.Resources.IDS_MSG_EQUO_ERR5003_NOTE;
					break;
				case 0x5100:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR5100 + Properties.Resources.IDS_MSG_EQUO_ERR5100_NOTE;
					break;
				case 0x5101:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR5101 + Properties.Resources.IDS_MSG_EQUO_ERR5101_NOTE;
					break;
				case 0x8100:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR8100 + Properties.Resources.IDS_MSG_EQUO_ERR8100_NOTE;
					break;
				case 0x8101:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR8101 + Properties.Resources.IDS_MSG_EQUO_ERR8101_NOTE;
					break;
				case 0x8102:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR8102 + Properties.Resources.IDS_MSG_EQUO_ERR8102_NOTE;
					break;
				case 0x8103:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR8103 + Properties.Resources.IDS_MSG_EQUO_ERR8103_NOTE;
					break;
				case 0x8104:
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERR8104 + Properties.Resources.IDS_MSG_EQUO_ERR8104_NOTE;
					break;
				default:
					// Unlisted codes, e.g. 0x6000, fall back to the generic ERRxxxx text.
					errorcode = Properties.Resources.IDS_MSG_EQUO_ERRxxxx + Properties.Resources.IDS_MSG_EQUO_ERRxxxx_NOTE;
					break;
			}
			return errorcode;
		}

		/*
		 * 測定器のステータス情報を文字列で表現する
		 * 引数：ステータス情報(0,2,3)
		 * 返値：文字列(0：モニタ中, 2：設定中(鍵モード), 3：設定中(COMモード))
		 */
		private string ConvertModeStatusActToString(EpcModeStatus mode)
		{
			// The mapping is one-to-one from enum value to resource string; the return value is
			// what ends up shown as the status text.
			string str;
			switch (mode)
			{
				case EpcModeStatus.MONITOR:
					str = Properties.Resources.IDS_EQUO_STATUS_MONITOR;
					break;
				case EpcModeStatus.REC:
					str = Properties.Resources.IDS_EQUO_STATUS_REC;
					break;
				case EpcModeStatus.SETTING_KEY:
					str = Properties.Resources.IDS_EQUO_STATUS_SETTING_KEY;
					break;
				case EpcModeStatus.SETTING_COM:
					str = Properties.Resources.IDS_EQUO_STATUS_SETTING_COM;
					break;
				case EpcModeStatus.FTP:
					str = Properties.Resources.IDS_EQUO_STATUS_FTP;
					break;
				case EpcModeStatus.HARD_CHECK:
					// HARD_CHECK deliberately maps to an empty string, not to the "none" text.
					str = "";
					break;
				case EpcModeStatus.KM_SETTINGS:
					str = Properties.Resources.IDS_EQUO_STATUS_KM_SETTINGS;
					break;
				case EpcModeStatus.ERROR:
					str = Properties.Resources.IDS_EQUO_STATUS_ERROR;
					break;
				case EpcModeStatus.ERROR_SD:
					str = Properties.Resources.IDS_EQUO_STATUS_ACCESS_SD;
					break;
				case EpcModeStatus.TEST:
					str = Properties.Resources.IDS_EQUO_STATUS_TEST;
					break;
				default:
					// Any value not listed above, including undefined casts, shows the "none"
					// status text.
					str = Properties.Resources.IDS_EQUO_STATUS_NONE;
					break;
			}
			return str;
		}
		/*
		 * 測定器のアラーム情報を文字列で表現する
		 * 引数：アラーム情報(0,1)
		 * 返値：文字列(0：なし, 1：発生中)
		 */
		private string ConvertModeStatusAlarmToString(EpcAlarmStatus mode)
		{
			string str;
			switch(mode)
			{
				case EpcAlarmStatus.OFF:
					str = Properties.Resources.IDS_EQUO_ALARM_NONE;
					break;
				case EpcAlarmStatus.ON:
					str = Properties.Resources.IDS_EQUO_ALARM_OCCUR;
					break;
				default:
					// Every value other than ON, including undefined ones, reads as no alarm.
					str = Properties.Resources.IDS_EQUO_ALARM_NONE;
					break;

			}
			return str;
		}
		/*
		 * 測定器と本体の時間のずれを文字列で表現する
		 * 引数:時刻情報
		 * 返値:文字列(1:ずれあり,0：ずれなし)
		 */
		private string ConvertTimeStatusToString(long gap)
		{
			string str;
			// With a threshold of 2000, a gap of 1999 reads as correct and 2000 as incorrect; a
			// negative gap is always below the threshold and so reads as correct.
			const long threshold = 2000;
		
			if (gap >= threshold)
			{
				str = Properties.Resources.IDS_EQUO_TIME_INCORRECT;
			}
			else
			{
				str = Properties.Resources.IDS_EQUO_TIME_CORRECT;
			}
			return str;
		}

		//エラーチェックの引数変換用
		private string ConvertDispTableColumnName(string caption)
		{
			// Accepts Japanese or English captions only; any other caption, such as a Chinese one,
			// maps to an empty string.
			string column_name = "";

			switch (caption){
				case "No.":
					column_name = "No";
					break;
				case "機器名": // 日本語
				case "Device Name": // 英語
					column_name = "Device_Name";
					break;
				case "IPアドレス":
				case "IP Address":
					column_name = "IP_Address";
					break;
				case "計測間隔":
				case "Measurement Cycle":
					column_name = "Measurement_Cycle";
					break;
				case "アラーム1上限":
				case "Alarm 1 Upper Limit":
					column_name = "Alarm1_Upper_Limit";
					break;
				case "アラーム1下限":
				case "Alarm 1 Lower Limit":
					column_name = "Alarm1_Lower_Limit";
					break;
				case "アラーム2上限":
				case "Alarm 2 Upper Limit":
					column_name = "Alarm2_Upper_Limit";
					break;
				case "アラーム2下限":
				case "Alarm 2 Lower Limit":
					column_name = "Alarm2_Lower_Limit";
					break;
				case "演算処理モード":
				case "Measurement Mode":
					column_name = "Measurement_Mode";
					break;
				case "記録モード":
				case "Recording Mode":
					column_name = "Recording_Mode";
					break;
				case "スリープ時画面表示":
				case "Sleep Screen Display":
					column_name = "Sleep_Screen_Display";
					break;
				case "アラームホールド":
				case "Alarm Hold":
					column_name = "Alarm_Hold";
					break;
				default:
					column_name = "";
					break;
			}
			return column_name;
		}

		/// <summary>
		/// リソースから文言を取得する
		/// </summary>
		private void ResourceSetting()
		{
			// Clear comes before AddRange so that repeated calls do not duplicate items.
			set_measurementCycle.Items.Clear();
			// ParameterErrorCheck converts combo-box text to and from its position in Items, so
			// this order is the numeric value order: the 1-second entry is 0 and the 60-minute
			// entry is 12.
			object[] tmp = new object[] {Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_1SEC,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_2SEC,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_5SEC,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_10SEC,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_20SEC,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_30SEC,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_1MIN,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_2MIN,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_5MIN,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_10MIN,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_20MIN,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_30MIN,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_CYCLE_60MIN,
										};
			this.set_measurementCycle.Items.AddRange(tmp);

			this.set_measurementMode.Items.Clear();
			// The mode items are indexed 0 to 3 in this order.
			tmp = new object[] {Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_NORM,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_MAX,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_MIN,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_AVE
										};
			this.set_measurementMode.Items.AddRange(tmp);

			this.set_measurementRange.Items.Clear();
			// Two range choices, at index 0 and 1.
			tmp = new object[] {Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_MEASUREMENT_RANGE_NORMAL,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_MEASUREMENT_RANGE_AUTO
										};
			this.set_measurementRange.Items.AddRange(tmp);

			this.set_startTrigger.Items.Clear();
			// Two start trigger choices: off (0) and specified time (1).
			tmp = new object[] {Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_START_TRIGGER_OFF,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_START_TRIGGER_SPECIFY_TIME
										};
			this.set_startTrigger.Items.AddRange(tmp);

			this.set_endTrigger.Items.Clear();
			// Three end trigger choices: off (0), specified time (1) and elapsed time (2).
			tmp = new object[] {Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_OFF,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_SPECIFY_TIME,
										Properties.Resources.IDS_FRM_MAIN_COMBOBOXCOLUMN_END_TRIGGER_ELAPSED_TIME
										};
			this.set_endTrigger.Items.AddRange(tmp);
		}
	}
}
