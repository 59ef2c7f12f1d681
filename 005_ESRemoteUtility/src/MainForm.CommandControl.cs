/*
 * Drives the command side of the main form. BeforeCommandCheck and CommandCheck decide which
 * ticked rows of remoteExecTable may take a Command, then ask the user to confirm.
 * ErrorMessageProc reports the first queued row that holds an error status. SettingAfterProcess
 * waits, then reads each reachable device again through EPCControl so the grid shows its latest
 * status. setWindowStatus switches controls between busy and idle layouts and records
 * thisFormStatus, which tabControl1_Selecting reads to refuse tab changes. DoEventSleep is the
 * shared wait and pumps messages between 100 ms sleeps. Rows are addressed by index, so
 * remoteExecTable, dispTable, sourceTable and both grids must stay aligned row for row.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Util;
using ESRemoteEpcIF;
using ESRemoteUtility.Properties;
using System.Threading;

namespace ESRemoteUtility
{
    public partial class MainForm : Form
    {
        #region "エラー表示処理"

        /// <summary>
        /// 送信コマンドのエラー表示処理を行う
        /// </summary>
        /// <param name="com">コマンド：com</param>
        /// <param name="execute_list">実行キュー：execute_list</param>
        /// <returns>エラー表示処理結果：1</returns>
        private int ErrorMessageProc(Command com, List<int[]> execute_list)
        {
            int rows;

            // The loop stops at the first queued row that needs a message, so each call shows at
            // most one dialog even when many rows failed.
            for (int j = 0; j < execute_list.Count; j++)
            {
                // Each entry of execute_list carries the remoteExecTable row index in element 0.
                // No other element is read here.
                rows = execute_list[j][0];         // No.8 EQUOX-032 メサージの修正 20110516

                // A row qualifies when its status has been obtained. It also qualifies when its
                // Error_Status equals IDS_EQUO_ERROR_COM while its status is still
                // IDS_EQUO_STATUS_NONE. A row with no status and any other error is skipped.
                if (((string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_NONE) ||
                    ((string)remoteExecTable.Rows[rows]["Error_Status"] == Resources.IDS_EQUO_ERROR_COM))
                {
                    // The message depends only on the command, not on which error the row holds. A
                    // command not matched below, such as Command.NONE, shows nothing and the loop
                    // moves on to the next row.
                    if ((string)remoteExecTable.Rows[rows]["Error_Status"] != "")
                    {
                        if (com == Command.START_RECORDING)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_START_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.STOP_RECORDING)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_STOP_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.WRITE_TO_SD_CARD)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_SDWRITE_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.CLEAR_ALARM)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_ALCLEAR_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.TIME_ADJUSTMENT)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_SETTIME_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.RESTART)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_RESTART_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.CLEAR_ERROR)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_ERRCLEAR_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.UPDATE)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_UPDATE_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.WRITE_SETTINGS)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_SETWRITE_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }
                        else if (com == Command.CHANGE_KMX_MODE)
                        {
                            MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_MODECHANGE_ERR,
                                            Resources.IDS_FRM_MAIN_TEXT,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning);
                            return -1;
                        }

                    }	//No.2 EQUOX-45 エラーメッセージの制御変更 ・・・EQUO_No2_不具合対応（EQUOX-43）・
                }
            }
            // Reached only when no queued row produced a message, so 1 means there is nothing to
            // report.
            return 1;
        }
        #endregion

    #region "セル編集制御"

		/// <summary>
		/// 編集可能行確認
		/// </summary>
		/// <param name="row_no">行番号：row_no</param>
		/// <returns>確認結果：false or true</returns>
		private bool isEditableRow(int row_no )
		{
			// A row is not editable while its status is still IDS_EQUO_STATUS_NONE, or while it is
			// recording, sending by FTP or accessing the SD card.
			if(( (string)remoteExecTable.Rows[row_no]["Status"] == Resources.IDS_EQUO_STATUS_NONE )  ||
			     ( (string)remoteExecTable.Rows[row_no]["Status"]     == Resources.IDS_EQUO_STATUS_REC)         ||			// No.2 EQUOX-43 記録中状態チェック追加
			     ( (string)remoteExecTable.Rows[row_no]["Status"]     == Resources.IDS_EQUO_STATUS_FTP)         || 		// No.2 EQUOX-43 FTP送信状態チェック追加
			     ( (string)remoteExecTable.Rows[row_no]["Status"]     == Resources.IDS_EQUO_STATUS_ACCESS_SD) )			// No.2 EQUOX-43 SDアクセス中状態チェック追加
			{
				return false;
			}
			// An IP_Address of "--" rejects the row whatever its status is.
			if((string)remoteExecTable.Rows[row_no]["IP_Address"] == "--")
				return false;
			
		    return true;
		}

		/// <summary>
		/// ターミナル参照可能確認
		/// </summary>
		/// <param name="row_no">行番号：row_no</param>
		/// <returns>確認結果：false or true</returns>
		private bool isReadableRow(int row_no)
		{
			// Reading needs only a known status and an address. Unlike isEditableRow, busy states
			// such as recording still pass.
			if((string)remoteExecTable.Rows[row_no]["Status"] == Resources.IDS_EQUO_STATUS_NONE)
				return false;
			
			if((string)remoteExecTable.Rows[row_no]["IP_Address"] == "--")
				return false;
			
		    return true;
		}

    /// <summary>
    /// 有効？回数チェック
    /// </summary>
    /// <param name="buttonName">ボタン名称：buttonName</param>
    /// <returns>行ループ位置</returns>	//No.2 EQUOX-50 「書き込みボタンの制御」誤り　・・・EQUO_No2_不具合対応（EQUOX-43）・
    private int getValidRowCount(string buttonName)
    {
        int maxCnt;
        maxCnt = 0;
        // The result is the number of changed setting columns in the first row that passes the
        // button filter and has any change, or 0 when no row does. Example: if row 0 fails the
        // filter and row 1 differs from sourceTable in two columns, the loop breaks at row 1 and
        // returns 2. Rows after it are never examined.
        for(int j = 0; j < remoteExecTable.Rows.Count; j++)
        {
			//No.1 仕様変更 20110329
            if (buttonName == Resources.IDS_FRM_MAIN_TABPAGE_BTN_WRITE)
            {
                if (isEditableRow(j) == false)
                {
                    continue;
                }
            }
            else if (buttonName == Resources.IDS_FRM_MAIN_TABPAGE_BTN_READ)
            {
                if (isReadableRow(j) == false)
                {
                    continue;
                }
            }
            else if (buttonName == Resources.IDS_FRM_MAIN_TABPAGE_BTN_UPDATE)
            {
                // For the update button, the row must be ticked in the target column of
                // dataGridView2 at the same row index. It must also have a known status and an
                // address.
                if ((dataGridView2.Rows[j].Cells["target"].Value.Equals(false)) ||
                    ((string)remoteExecTable.Rows[j]["Status"] == Resources.IDS_EQUO_STATUS_NONE) ||
                    ((string)remoteExecTable.Rows[j]["IP_Address"] == "--"))
                {
                    continue;
                }
            }
            //No.8 EQUOX-138 展開設定の更新ボタンの制御 20110624
            else if (buttonName == Resources.IDS_FRM_MAIN_TABPAGE_BTN_SETTING)
            {
                // The settings button uses the same readability rule as the read button.
                if (isReadableRow(j) == false)			// No.3 EQUOX-97 設定の書込ボタンの有効判定の対応 2011/05/23
                {
                    continue;
                }
            }

            List<string> parameterCheckList = new List<string>();
            foreach (DataGridViewColumn column in dataGridView1.Columns)
            {
                // Identity columns are not settings and are never counted as changes.
                if ((column.DataPropertyName == "No") ||
                    (column.DataPropertyName == "Device_Name") ||
                    (column.DataPropertyName == "Serial_No") ||
                    (column.DataPropertyName == "IP_Address")
                    )
                {
                    continue;
                }
                else if (!Equals(dispTable.Rows[j][column.DataPropertyName],
                                 this.sourceTable.Rows[j][column.DataPropertyName]))
                {
                    parameterCheckList.Add(column.DataPropertyName);
                }
            }
            if (parameterCheckList.Count != 0)
            {
                maxCnt = parameterCheckList.Count;
                break;
            }
		}		// No,1 仕様変更 20110329
		return maxCnt;
    }
    #endregion

    #region "ウエイト制御"

		/// <summary>
		/// ウェイト最適化
		/// </summary>
		/// <param name="time">時間：time</param>
		/// <param name="cansel">中断フラグ：cansel</param>
		private void DoEventSleep(int time, bool cansel)
		{
			// time is a count of 100 ms steps, so time 5 waits about 500 ms. The real wait is
			// longer by however long the pumped events take.
			for(int i = 0; i < time; i++)
			{
		        //中断要求中で中断要求可能フラグ
		        if ((Cansel_Flag == true) && (cansel == true))
		        {
		            return;
		        }
				Thread.Sleep(100);

				// Application.DoEvents processes pending window messages, so the form repaints and
				// can take a cancel click during the wait. Event handlers may run re-entrantly at
				// this point.
				Application.DoEvents();
			}
		}
    #endregion

    #region "コマンド動作制御"

    /// <summary>
    /// 更新要求終了処理
    /// </summary>
    /// <param name="com">コマンド：com</param>
    /// <param name="execute_list">実行キュー：execute_list</param>
    /// <returns>処理結果：1</returns>
    public int SettingAfterProcess(string com, List<int[]> execute_list)
		{
	        int rows;

			//転送設定コマンドの場合機器再起動するので待つ
			if(com == Resources.IDS_EQUO_CMD_SETTING)
			{
				DoEventSleep(restartWaitTime, false);
			}
			else
			{
				DoEventSleep(WM_APP_WPARA_DISP, false);
			}

            //送受信不具合への対応 ここから
            //相手側の再起動中にアクセスして通信エラーに出来ているのでエラーリストを作っておいて
            //再起動中にエラーになったものは再起動が終わった段階でリトライする
			List<int[]> retryList = new List<int[]>();
			// Collects the rows whose Error_Status equals IDS_MSG_EQUO_ERR0A. Each int[2] stores
			// the row index in element 0 and leaves element 1 at zero.
			for(int j = 0 ; j < execute_list.Count ; j++)
			{
                rows = execute_list[j][0];			// No.8 EQUOX-032 メサージの修正 20110516

                if (((string)remoteExecTable.Rows[rows]["Error_Status"] != "")
					&& (Resources.IDS_MSG_EQUO_ERR0A == (string)remoteExecTable.Rows[rows]["Error_Status"]))
				{
					int[] no = new int[2];
					no[0] = execute_list[j][0];
					retryList.Add(no);
				}
			}
			
			if(retryList.Count != 0)
			{
				// An extra wait of about 500 ms before the collected rows are checked.
				DoEventSleep(5, false);

				// Up to three passes count the collected rows that no longer show
				// IDS_MSG_EQUO_ERR0A. The loop stops as soon as every collected row is clear.
				for(int k = 0 ; k < 3 ; k++)
				{
	                int okCount = 0;
                    for (int j = 0; j < retryList.Count; j++)
                    {
                        rows = retryList[j][0];
                        if ( ("" == (string)remoteExecTable.Rows[rows]["Error_Status"])
						|| (Resources.IDS_MSG_EQUO_ERR0A != (string)remoteExecTable.Rows[rows]["Error_Status"]) )
                        {
                            okCount++;
                        }
                    }
                    if (okCount == retryList.Count)
                    {
                        break;
                    }
				}
			}
			//送受信不具合への対応 ここまで
			
			//エラー無しのものを再度読んで最新の状態にする
			for(int j = 0 ; j < execute_list.Count ; j++)
			{
                rows = execute_list[j][0];
                // Rows still marked with IDS_EQUO_ERROR_COM are skipped. Every other row,
                // including rows with other errors, is read again.
                if (((string)remoteExecTable.Rows[rows]["Error_Status"] != "")
					&& ((string)remoteExecTable.Rows[rows]["Error_Status"] == Resources.IDS_EQUO_ERROR_COM))
				{
					// do nothing
				}
				else
				{
					string IP;
					int PORT;
		            System.Threading.Thread thread;
		            try
		            {
			            IP   = (string)remoteExecTable.Rows[rows]["IP_Address"];
			            // The device is always contacted on port 2323.
			            PORT = 2323;
						EPCControl EpcControl;
						EpcControl = new EPCControl( IP , PORT );

		                Exception es = null;
						//スレッド作る
			            thread = new Thread((ThreadStart)delegate()
				        {
				            try
				            {
				                EpcControl.UpDated();
				            }
				            catch (ESRemoteException ex)
				            {
				                // Only the message is kept, so the logged stack trace is the one
				                // from the rethrow below, not from inside UpDated.
				                es = new ESRemoteException(ex.Message);
				            }
				            catch (Exception ex)	// No.2 EQUOX-45 エラーメッセージの制御変更 ・・・EQUO_No2_不具合対応（EQUOX-43）・
				            {
				                es = new Exception(ex.Message);
				            }
				        });
						//スタート
		                thread.Start();
						//スレッドの処理が終わるまでループ
		                while (thread.IsAlive)
		                {
		                    Thread.Sleep(100);
		                    Application.DoEvents();
		                }
		                //例外は内部で発生しているのでここで再度投げる
						if (es != null)	// No.2 EQUOX-45 エラーメッセージの制御変更 ・・・EQUO_No2_不具合対応（EQUOX-43）・
						{
						   	throw es;
						}

						//ここまで通信に成功して来たので見かけ上のステータスを更新する
						RowsStatusSet(rows, EpcControl);
					}
					catch (ESRemoteException ex)
					{
						//コミュニケーションエラーの設定
						RowsRemoteExceptionSet_error(rows, ex);
						
						//ステータス設定
						RowsRemoteExceptionSet_status(rows, ex);
						
						Logger.ForDebug.Write(LogLevel.FatalError,
				                              "ESRemoteException",
				                              "MESSAGE:{0}, STACK:{1}",
				                              ex.Message,
				                              ex.StackTrace);
		            }
		            catch (Exception ex)		// No.2 EQUOX-45 エラーメッセージの制御変更 ・・・EQUO_No2_不具合対応（EQUOX-43）・
		            {
		                // Any other failure shows its message in a dialog for that row, and the
		                // remaining rows are still processed.
		                MessageBox.Show(ex.Message);
		                Logger.ForDebug.Write(LogLevel.FatalError,
				                              "UnknownException",
				                              "MESSAGE:{0}, STACK:{1}",
				                              ex.Message,
				                              ex.StackTrace);
		            }
		        }
			}
			
		    // Always returns 1. Per-row outcomes are left in remoteExecTable.
		    return 1;
		}
	#endregion

    #region "ウインドウステート制御"

    /// <summary>
    /// フォームウインドウのステートを設定する
    /// </summary>
    /// <param name="s">ステートID：s</param>
    private void setWindowStatus(MainFormWindowState s)
		{
			// Each state sets only the enabled flags and texts it cares about and leaves the rest
			// as they were. The final layout therefore also depends on the previous state.
			switch(s)
			{
				case MainFormWindowState.disableAll:
					// Disabling the form leaves the child controls' own flags untouched, so they
					// return as they were once the form is enabled again.
					this.Enabled = false;
		    		thisFormStatus = MainFormWindowState.disableAll;
		            break;
				// While status is being read, the update and read buttons take the cancel text,
				// and the other actions are locked.
				case MainFormWindowState.loadingState:
					this.Enabled = true;
					menuStrip1.Enabled = false;
					groupBox1.Enabled = false;
					toolStripStatusLabel1.Visible = true;
					toolStripProgressBar1.Visible = true;
					thisFormStatus = MainFormWindowState.loadingState;
					toolStripStatusLabel1.Text = Resources.IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_GET;
					btnUpdateStatus.Text = Resources.IDS_FRM_MAIN_BTN_CANCEL;
					btnReadSettings.Text = Resources.IDS_FRM_MAIN_BTN_CANCEL;
					btnExit.Enabled 		= false;
					btnSend.Enabled 		= false;
					btnSelectAll.Enabled 	= false;
					btnCancelAll.Enabled 	= false;
					cmbCommand.Enabled 		= false;
					btnWriteSettings.Enabled = false;
					tsmiLoadSettings.Enabled = false;
					tsmiSaveSettings.Enabled = false;
		            break;
				case MainFormWindowState.remoteExecTabActive:
                    // Waits activeWaitTime steps of 100 ms, pumping messages, before anything
                    // below is re-enabled. The form keeps its busy layout during this wait.
                    DoEventSleep(activeWaitTime, false);					// No.2 EQUOX-241 トグルスイッチ操作化に伴うタイミング調整 20111115
					this.Enabled = true;
					menuStrip1.Enabled = true;
					groupBox1.Enabled = true;
					toolStripStatusLabel1.Visible = false;
					toolStripProgressBar1.Visible = false;
					thisFormStatus = MainFormWindowState.remoteExecTabActive;
					tabControl1.Enabled = true;
					btnUpdateStatus.Text = Resources.IDS_FRM_MAIN_BTN_STATUS_UPDATE;
					btnReadSettings.Text = Resources.IDS_FRM_MAIN_BTN_READ_SETTING;
					btnSend.Text = Resources.IDS_FRM_MAIN_BTN_CMD_SEND;
					btnUpdateStatus.Enabled = true;
					btnReadSettings.Enabled = true;
					btnExit.Enabled = true;
                    // Send is enabled only when a command text is chosen. Blank or whitespace-only
                    // text keeps it off.
                    if (cmbCommand.Text.Trim() == "")		// No.2 EQUOX-205「リモート実行」のコマンド選択で「未選択」を追加 20111031
                    {
                        btnSend.Enabled = false;
                    }
                    else
                    {
                        btnSend.Enabled = true;
                    }
					btnSelectAll.Enabled = true;
					btnCancelAll.Enabled = true;
					cmbCommand.Enabled 		 = true;
					btnWriteSettings.Enabled = true;
					tsmiLoadSettings.Enabled = true;
					tsmiSaveSettings.Enabled = true;
					// Activate brings the form to the foreground once the work has ended.
					Activate();
		            break;
				// Cancelling a remote run does not change thisFormStatus, so whatever state was
				// recorded before stays in force for tab switching.
				case MainFormWindowState.remoteCanseling:
					this.Enabled = true;
					toolStripStatusLabel1.Text = Resources.IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_CANCEL;
					btnUpdateStatus.Enabled = false;
					btnSend.Enabled = false;
					cmbCommand.Enabled 		 = false;
					btnWriteSettings.Enabled = false;
					tsmiLoadSettings.Enabled = false;
					tsmiSaveSettings.Enabled = false;
		            break;
				case MainFormWindowState.remoteExecuting:
					this.Enabled = true;
					menuStrip1.Enabled = false;
					groupBox1.Enabled = false;
					toolStripStatusLabel1.Visible = true;
					toolStripProgressBar1.Visible = true;
					// thisFormStatus is recorded as loadingState, not remoteExecuting.
					// tabControl1_Selecting blocks both, so tab switching is still refused.
					thisFormStatus = MainFormWindowState.loadingState;
					toolStripStatusLabel1.Text = Resources.IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_EXECUTE;
					btnExit.Enabled = false;
					btnSend.Text				 = Resources.IDS_FRM_MAIN_BTN_CANCEL;
					btnUpdateStatus.Enabled = false;
					btnSelectAll.Enabled = false;
					btnCancelAll.Enabled = false;
					cmbCommand.Enabled 		 = false;
					btnWriteSettings.Enabled = false;
					tsmiLoadSettings.Enabled = false;
					tsmiSaveSettings.Enabled = false;
		            break;
				// While parameters are read, only the read button takes the cancel text. Writing,
				// loading and saving settings are locked.
				case MainFormWindowState.loadingParameter:
					this.Enabled = true;
					dataGridView1.Enabled = false;
					menuStrip1.Enabled = false;
					toolStripProgressBar1.Visible = true;
					toolStripStatusLabel1.Visible = true;
					thisFormStatus = MainFormWindowState.loadingParameter;
					toolStripStatusLabel1.Text = Resources.IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_READ;
					btnReadSettings.Text = Resources.IDS_FRM_MAIN_BTN_CANCEL;
					btnExit.Enabled = false;
					cmbCommand.Enabled 		 = false;
					btnWriteSettings.Enabled = false;
					tsmiLoadSettings.Enabled = false;
					tsmiSaveSettings.Enabled = false;
		            break;
				case MainFormWindowState.parameterSettingsActive:
                    // Same pumped wait of activeWaitTime steps as the remote tab, done before the
                    // controls are re-enabled.
                    DoEventSleep(activeWaitTime, false);					// No.3 EQUOX-120 トグルスイッチ操作化に伴うタイミング調整 20111115
					this.Enabled = true;
					dataGridView1.Enabled = true;
					menuStrip1.Enabled = true;
					toolStripProgressBar1.Visible = false;
					toolStripStatusLabel1.Visible = false;
                    if (cmbCommand.Text.Trim() == "")		// No.2 EQUOX-205「リモート実行」のコマンド選択で「未選択」を追加 20111031
                    {
                        btnSend.Enabled = false;
                    }
                    else
                    {
                        btnSend.Enabled = true;
                    }
					btnWriteSettings.Text = Resources.IDS_FRM_MAIN_BTN_WRITE_SETTING;
					btnReadSettings.Text = Resources.IDS_FRM_MAIN_BTN_READ_SETTING;
					btnExit.Enabled = true;
					btnReadSettings.Enabled  = true;
					cmbCommand.Enabled 		 = true;
					btnWriteSettings.Enabled = true;
					tsmiLoadSettings.Enabled = true;
					tsmiSaveSettings.Enabled = true;
					thisFormStatus = MainFormWindowState.parameterSettingsActive;
		            break;
				case MainFormWindowState.settingParameter:
					this.Enabled = true;
					dataGridView1.Enabled = false;
					menuStrip1.Enabled = false;
					toolStripProgressBar1.Visible = true;
					toolStripStatusLabel1.Visible = true;
			    	// thisFormStatus is recorded as loadingParameter, which tabControl1_Selecting
			    	// also blocks. btnWriteSettings stays enabled because it now serves as the
			    	// cancel button.
			    	thisFormStatus = MainFormWindowState.loadingParameter;
					toolStripStatusLabel1.Text = Resources.IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_WRITE;
					btnWriteSettings.Text = Resources.IDS_FRM_MAIN_BTN_CANCEL;
					btnExit.Enabled = false;
					btnReadSettings.Enabled  = false;
					cmbCommand.Enabled 		 = false;
					btnWriteSettings.Enabled = true;
					tsmiLoadSettings.Enabled = false;
					tsmiSaveSettings.Enabled = false;
		            break;
				// Unlike the other cases, this leaves both this.Enabled and thisFormStatus
				// untouched.
				case MainFormWindowState.parameterCanseling:
					toolStripStatusLabel1.Text = Resources.IDS_FRM_MAIN_TOOLSTRIPSTATUSLABEL_CANCEL;
					btnWriteSettings.Enabled = false;
					btnReadSettings.Enabled = false;
					cmbCommand.Enabled 		 = false;
					btnWriteSettings.Enabled = false;
					tsmiLoadSettings.Enabled = false;
					tsmiSaveSettings.Enabled = false;
		            break;
			   	// With no device data, the menu and exit stay usable. Every button text is reset
			   	// to its idle wording, and the actions that need rows are disabled.
			   	case MainFormWindowState.nodata:
					menuStrip1.Enabled = true;
					this.Enabled = true;
					groupBox1.Enabled = false;
					toolStripStatusLabel1.Visible = false;
					toolStripProgressBar1.Visible = false;
					thisFormStatus = MainFormWindowState.nodata;
					btnExit.Enabled = true;
					
					btnWriteSettings.Text = Resources.IDS_FRM_MAIN_BTN_WRITE_SETTING;
					btnUpdateStatus.Text = Resources.IDS_FRM_MAIN_BTN_STATUS_UPDATE;
					btnSend.Text = Resources.IDS_FRM_MAIN_BTN_CMD_SEND;
					btnReadSettings.Text = Resources.IDS_FRM_MAIN_BTN_READ_SETTING;
					
					btnUpdateStatus.Enabled = false;
					btnSelectAll.Enabled = false;
					btnCancelAll.Enabled = false;
					cmbCommand.Enabled 		 = false;
					btnWriteSettings.Enabled = false;
					btnReadSettings.Enabled = false;
					btnUpdateStatus.Enabled = false;
					tsmiLoadSettings.Enabled = false;
					tsmiSaveSettings.Enabled = false;
					Activate();
					break;
			    // Any other state only enables the form and leaves thisFormStatus as it was.
			    default:
			        this.Enabled = true;
			        break;
			}
		}
		
		/// <summary>
		/// タブAction
		/// </summary>
		private void tabControl1_Selecting(object sender, TabControlCancelEventArgs e)
		{
			//条件要注意。ウインドウステート遷移表参照

			//処理中はタブを切り替えない
			if (thisFormStatus == MainFormWindowState.loadingState ||
				thisFormStatus == MainFormWindowState.remoteExecuting ||
				thisFormStatus == MainFormWindowState.remoteCanseling ||
				thisFormStatus == MainFormWindowState.loadingParameter ||
				thisFormStatus == MainFormWindowState.settingParameter ||
				thisFormStatus == MainFormWindowState.parameterCanseling ||
				thisFormStatus == MainFormWindowState.disableAll)
		    {
		        // Keeps the current tab while thisFormStatus names any busy or disabled state.
		        // Idle states such as remoteExecTabActive, parameterSettingsActive and nodata
		        // allow the switch.
		        e.Cancel = true;
		    }
		}
	#endregion

    #region "コマンド発行事前処理"

    /// <summary>
    /// Checks every ticked row against cmd, shows which rows cannot take it, and asks for
    /// confirmation. Returns 0 to go ahead or -1 to stop. Sets cmdData to the mode chosen for
    /// Command.CHANGE_KMX_MODE, and to 0 otherwise.
    /// </summary>
    private int BeforeCommandCheck(Command cmd, out int cmdData)
		{
			bool bRecordingFound = false;
			bool bRecordedFound = false;
			int retVal = 0;
			int TargetCount = 0;
			// Holds the device names of ticked rows that fail CommandCheck, for ErrDialog.
			System.Data.DataTable errorDeviceList = new System.Data.DataTable();
			errorDeviceList.Columns.Add("Device_Name");
			// Each entry holds the name, serial number and IP address of a ticked row that passed
			// CommandCheck. The list is handed to the mode dialog.
			List<string[]> target = new List<string[]>();

	        cmdData = 0; 

            // dataGridView2 is indexed with the same row number, so the grid must list its rows in
            // remoteExecTable order.
            for (int r = 0; r < remoteExecTable.Rows.Count; r++)
			{
				if(dataGridView2.Rows[r].Cells["target"].Value.Equals(false))
				{
					// TargetCount counts unticked rows. They are skipped entirely and do not
					// affect the recording flags.
					TargetCount++;
					continue;
				}
				// Both -1 and -2 from CommandCheck put the row on the error list.
				if(CommandCheck(cmd, r) < 0)
				{
					string[] eDevices = new string[1];
					eDevices[0] = (string)remoteExecTable.Rows[r]["Device_Name"];
					errorDeviceList.Rows.Add(eDevices);
				}
				else
				{
	                string[] devices = new string[3];
	                devices[0] = remoteExecTable.Rows[r]["Device_Name"].ToString();
	                devices[1] = remoteExecTable.Rows[r]["Serial_No"].ToString();
	                devices[2] = remoteExecTable.Rows[r]["IP_Address"].ToString();
	                target.Add(devices);
				}
				// The recording flags are taken from every ticked row, whether or not it passed
				// CommandCheck.
				if (remoteExecTable.Rows[r]["Status"].ToString().Trim() == Resources.IDS_EQUO_STATUS_REC)
				{
					bRecordingFound = true;
				}
				int recData=0 ;
				// A Recorded_Data_Count that does not parse as an integer is ignored rather than
				// treated as an error.
				if( int.TryParse( remoteExecTable.Rows[r]["Recorded_Data_Count"].ToString().Trim(), out recData ) == true )
				{
				if (recData > 0)
				{
					bRecordedFound = true;
				}
				}
			}

			// Stops when no ticked row can take the command. Example: 5 rows with 2 unticked and 3
			// failing gives 3 + 2 = 5, so the message appears and -1 is returned. An empty table
			// gives 0 + 0 = 0 and also stops.
			if(errorDeviceList.Rows.Count + TargetCount == remoteExecTable.Rows.Count)
			{
				MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_NONE,
								Resources.IDS_FRM_MAIN_TEXT,
								MessageBoxButtons.OK);
				retVal = -1;
				return retVal;
			}
			
			// The mode change skips the confirmation and extra warnings below. dlg.Mode is copied
			// into cmdData even after a cancel, so callers must check the return value before
			// using cmdData.
			if(cmd == Command.CHANGE_KMX_MODE)
			{
				KmxChangeModeDlg dlg = new KmxChangeModeDlg();
				dlg.TargetList = target;

				if(dlg.ShowDialog() == DialogResult.Cancel)
				{
					retVal = -1;
				}
				int mode = dlg.Mode;
				cmdData = mode;
	            return retVal;
			}
			
			// With no failing rows, a plain OK/Cancel confirmation is shown. Otherwise ErrDialog
			// lists the failing devices, and its Cancel stops the command.
			if(errorDeviceList.Rows.Count == 0)
			{
				if (DialogResult.Cancel == MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_CHECK,
				                                           	Resources.IDS_FRM_MAIN_TEXT,
				                                            MessageBoxButtons.OKCancel,
				                                            MessageBoxIcon.None,
				                                            MessageBoxDefaultButton.Button1))
				{
					retVal = -1;
					return retVal;
				}
			}
			else
			{
				ErrDialog dlg = new ErrDialog(errorDeviceList);

				dlg.ShowDialog();

				if (dlg.DialogResult == DialogResult.Cancel)
				{
					retVal = -1;
					return retVal;
				}
			}
			// Extra warnings come after confirmation. START_RECORDING asks again when any ticked
			// row already holds recorded data, and RESTART asks again when any ticked row is
			// recording. Both default to No, and No returns -1.
			switch (cmd)
			{
				case Command.START_RECORDING:		//記録開始
					if (bRecordedFound == true)
					{
						if (DialogResult.No == MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_START_CHECK,
					                                       		Resources.IDS_FRM_MAIN_TEXT,
					                                         	MessageBoxButtons.YesNo,
					                                         	MessageBoxIcon.Warning,
					                                         	MessageBoxDefaultButton.Button2))
						{
							retVal = -1;
						}
					}
					break;

				// These commands need no further confirmation.
				case Command.STOP_RECORDING:		//記録停止
				case Command.WRITE_TO_SD_CARD:	// No.2 EQUOX-55 SDFormat追加にたいする対応・・・EQUO_No2_FUNCTION追加（EQUOX-43）・
				case Command.CLEAR_ALARM:	//アラームクリア
				case Command.TIME_ADJUSTMENT:	//時刻設定
					break;

				case Command.RESTART:		//再起動
					if (bRecordingFound == true)
					{
						if (DialogResult.No == MessageBox.Show(Resources.MSG_FRMMAIN_BTN_COMMAND_RESTART_CHECK,
					                                       		Resources.IDS_FRM_MAIN_TEXT,
					                                         	MessageBoxButtons.YesNo,
					                                         	MessageBoxIcon.Warning,
					                                         	MessageBoxDefaultButton.Button2))
						{
							retVal = -1;
						}
					}
					break;
				
				case Command.CLEAR_ERROR:
					break;
				
				default:
					break;
			}
			return retVal;
		}
		#endregion

		#region "コマンド発行条件確認"

		/// <summary>
		/// コマンド発行条件を確認する
		/// </summary>
		/// <param name="com">コマンド：com</param>
		/// <param name="rows">行番号：rows</param>
		/// <returns>
		///     0:コマンド発行可能<br />
		///     -1:コマンド発行不可<br />
		///     -2:コマンド発行不可（ステータス未取得）
		/// </returns>
		private int CommandCheck(Command com, int rows)
		{
		    // ret starts at 0, and each failed condition sets it to -1, so several failures still
		    // give -1. RESTART, UPDATE and any command without a case return 0 once the status is
		    // known.
		    int ret = 0;

			if (com == Command.NONE)
			{
				return -1;
			}

		    // -2 marks a row whose status has never been read. This is checked before any
		    // command-specific rule.
		    if ((string)remoteExecTable.Rows[rows]["Status"] == Resources.IDS_EQUO_STATUS_NONE)
		    {
				return -2;
		    }

            switch (com)
            {
				case Command.START_RECORDING:     //記録開始
					// Recording can start only on an error-free row in IDS_EQUO_STATUS_MONITOR
					// status.
					if (remoteExecTable.Rows[rows]["Error_Status"].ToString().Trim() != "")
					{
						//エラーのあるものはNG
						ret = -1;
					}
					if ((string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_MONITOR)
					{
						//監視状態以外はNG
						ret = -1;
				    }
		            break;
                case Command.STOP_RECORDING:       //記録停止
					if (remoteExecTable.Rows[rows]["Error_Status"].ToString().Trim() != "")
					{
						//エラーのあるものはNG
						ret = -1;
					}
					
					if ((string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_REC)
					{
						//記録中以外はNG
						ret = -1;
				    }
		            break;
				case Command.WRITE_TO_SD_CARD:	// No.2 EQUOX-99 SDFormat追加にたいする対応・・・EQUO_No2_FUNCTION追加（EQUOX-43）・
					if (remoteExecTable.Rows[rows]["Error_Status"].ToString().Trim() != "")
					{
						//エラーのあるものはNG
						ret = -1;
					}
					
					// Writing to the SD card needs an error-free row in recording or monitor
					// status.
					if ( ( (string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_REC ) &&
					     ( (string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_MONITOR ) )
					{
						// 記録中以外はNG
						// 監視中以外はNG
						ret = -1;
				    }
		            break;
				case Command.CLEAR_ALARM:	//アラームクリア
					// Clearing an alarm needs a non-blank Alarm_Status and a monitor, recording or
					// SD access status. Error_Status is not checked here.
					if (remoteExecTable.Rows[rows]["Alarm_Status"].ToString().Trim() == "")
					{
						//アラームの無いものはNG
						ret = -1;
					}
					if( ( (string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_MONITOR )		// No.2 EQUOX-43 記録中状態チェック追加
					 && ( (string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_REC     )		// No.2 EQUOX-43 記録中状態チェック追加
			     	 && ( (string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_ACCESS_SD ))	// No.2 EQUOX-43 SDアクセス中状態チェック追加
					{
						//監視状態以外はNG
						ret = -1;
				    }
		            break;
                case Command.TIME_ADJUSTMENT:   //時刻設定
					// Time adjustment ignores Error_Status and accepts the monitor,
					// IDS_EQUO_STATUS_SETTING_KEY or FTP status.
					if( ( (string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_MONITOR ) &&		// No.3 EQUOX-91 再起動直後はステータス「設定鍵起動」なので、時刻設定コマンド抑止しない様に変更・・・EQUO_No3_不具合対応（EQUOX-90） 
					    ( (string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_SETTING_KEY ) &&
					    ( (string)remoteExecTable.Rows[rows]["Status"] != Resources.IDS_EQUO_STATUS_FTP ) )
					{
						//監視状態、設定鍵起動、FTP送信状態以外はNG
		        	    ret = -1;
					}
					break;
				case Command.RESTART:     //再起動
		            break;
		        case Command.CLEAR_ERROR:		// No.2 EQUOX-61 COMMANDにエラークリアを追加・・・EQUO_No2_FUNCTION追加（EQUOX-44）・
					// Clearing an error is allowed in any known status, as long as Error_Status is
					// not blank.
					if (remoteExecTable.Rows[rows]["Error_Status"].ToString().Trim() == "")
					{
						//エラーの無いものはNG
						ret = -1;
					}
		            break;
		        case Command.UPDATE:
					break;
				case Command.CHANGE_KMX_MODE:
					string error_status = remoteExecTable.Rows[rows]["Error_Status"].ToString().Trim();
					string status = remoteExecTable.Rows[rows]["Status"].ToString().Trim();
					// The model comes from Device_ID in sourceTable at the same row index.
					// int.Parse throws if the value is not an integer, and that exception leaves
					// this method.
					EpcModelId modelId = (EpcModelId)int.Parse(sourceTable.Rows[rows]["Device_ID"].ToString());

					// Only EpcModelId.KMX21 qualifies. The row must also be error-free and in
					// monitor, FTP or IDS_EQUO_STATUS_KM_SETTINGS status. Trimmed values are
					// compared here, unlike in the cases above.
					if( modelId != EpcModelId.KMX21 )	// No.3-1 EQUOX-143 EQUOXK以外の動作保証外機種の判定 20110713	
					{
						ret = -1;
					}
					if (error_status != "")				// エラーがあるものはNGエラー無しを追加
					{
						ret = -1;
					}
					if( ( status != Resources.IDS_EQUO_STATUS_MONITOR ) &&
					    ( status != Resources.IDS_EQUO_STATUS_FTP ) &&
					    ( status != Resources.IDS_EQUO_STATUS_KM_SETTINGS ))
					{
						ret = -1;
					}
					break;
        	}
		    return ret;
        }
        #endregion
    }
}
