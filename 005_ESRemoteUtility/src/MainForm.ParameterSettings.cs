/*
 * Handles the parameter-settings tab of the main form: sending edited parameter values to remote
 * devices, saving the edited table to a CSV file and loading one back, copying one edit to other
 * selected cells, and filling a cell from right-click menus. The shared state is index-aligned:
 * row i of dispTable (edited values), sourceTable (values last read or sent), remoteExecTable
 * (status and IP address) and the grids all describe the same device, and a cell counts as pending
 * wherever dispTable and sourceTable differ. The long-running work (socket send, file write, file
 * read) runs on a worker thread while the UI thread polls it with Sleep and DoEvents, so the form
 * stays responsive. Because of that polling, Cansel_Flag can be set by a click that arrives while
 * an operation is running, and each handler resets it once it finishes.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Data;
using System.Drawing;
using System.Text;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.FileIO;

using ESRemoteEpcIF;
using Util;


namespace ESRemoteUtility
{
  /// <summary>
  /// PF基本設定
  /// </summary>
  public partial class MainForm : Form
  {
    #region PF基本設定

    /// <summary>
    /// 「設定書込ボタン」のイベント処理
    /// </summary>
    /// <param name="sender">イベントハンドラー</param>
    /// <param name="e">イベントハンドラー</param>
    private void
       btnWriteSettings_Click(
       object sender,
       EventArgs e)
    {
      // While a write is running, the same button serves as the cancel button. When its caption
      // matches the cancel resource text, this click only requests a stop. The click can arrive
      // during the write loop below because that loop pumps messages with DoEvents.
      if (btnWriteSettings.Text
          == Properties.Resources.IDS_FRM_MAIN_BTN_CANCEL)
      {
        setWindowStatus(MainFormWindowState.parameterCanseling);
        // The write loop checks this flag only after a row has finished, so the device being sent
        // to at that moment still completes its send before the loop breaks.
        Cansel_Flag = true;

        return;
      }

      // パラメータ設定の対象がない場合
      if (0 == getValidRowCount(((System.Windows.Forms.ButtonBase)sender).Text))
      {
        // The pending-row count is computed using this button's own caption. When it is zero, a
        // notice is shown and nothing is sent or changed.
        System.Windows.Forms.MessageBox.Show(
            ESRemoteUtility.Properties.Resources.MSG_FRMMAIN_BTN_SETWRITE_NONE,
            ESRemoteUtility.Properties.Resources.IDS_FRM_MAIN_TEXT,
            System.Windows.Forms.MessageBoxButtons.OK);
        return;
      }

      // パラメータ設定確認ダイアログの表示
      if (DialogResult.No
        == MessageBox.Show(
            Properties.Resources.MSG_FRMMAIN_BTN_SETWRITE_CHECK,
            Properties.Resources.IDS_FRM_MAIN_TEXT,
            MessageBoxButtons.YesNo,
            MessageBoxIcon.None,
            MessageBoxDefaultButton.Button1))
      {
        // Answering No leaves every table and the window state as they were.
        return;
      }

      // The window state is switched before any device is contacted. The final step of this
      // handler restores the parameter-settings state, and it does so after a cancel as well.
      setWindowStatus(MainFormWindowState.settingParameter);

      // 中止フラグ初期化
      Cansel_Flag = false;

      // ステータス列の背景色クリア実行対象リスト
      List<int[]> successRows = new List<int[]>();

      // リモート制御列ループ
      for (int i = 0; i < remoteExecTable.Rows.Count; i++)
      {
        dataGridView2.Rows[i].Cells["target"].Value.Equals(false);

        // ステータスが「--」、「REC」、「FTP」、取得不可(IPアドレスが 「--」)ではない場合
        if (((string)remoteExecTable.Rows[i]["Status"] != Properties.Resources.IDS_EQUO_STATUS_NONE) &&
         ((string)remoteExecTable.Rows[i]["Status"] != Properties.Resources.IDS_EQUO_STATUS_REC) &&
         ((string)remoteExecTable.Rows[i]["Status"] != Properties.Resources.IDS_EQUO_STATUS_FTP) &&
         ((string)remoteExecTable.Rows[i]["IP_Address"] != "--"))
        {

          // Each row has its own try block, so a failure on one device is reported for that row
          // only. The loop then moves on to the next row unless a cancel has been requested.
          try
          {
            // 変更行のデータ収集
            Dictionary<string, object> data = new Dictionary<string, object>();
            // The payload holds only the columns whose edited value in dispTable differs from the
            // value in sourceTable; the four identity columns are never sent. Because row i here
            // indexes dispTable, sourceTable and remoteExecTable alike, the three tables must keep
            // the same row order.
            foreach (DataGridViewColumn column in dataGridView1.Columns)
            {
              if (("No" == column.DataPropertyName)
                || ("Device_Name" == column.DataPropertyName)
                || ("Serial_No" == column.DataPropertyName)
                || ("IP_Address" == column.DataPropertyName))
              {
                continue;
              }

              // 読込有効の行の取得値と、
              // 編集後の値が異なる場合
              if (!Equals(dispTable.Rows[i][column.DataPropertyName],
                  sourceTable.Rows[i][column.DataPropertyName]))
              {
                // 更新データとして格納
                object setData = 0;
                // Combo-box columns are sent as the position of the edited text in the column's
                // item list, converted to decimal. For example, with items {"OFF","ON"} and the
                // text "ON", the value 1 is sent; text that is not in the list gives -1.
                Type columnType = dataGridView1.Columns[column.Name].GetType();
                DataGridViewComboBoxColumn combColumn
                    = new DataGridViewComboBoxColumn();

                // 判定
                if (columnType.Equals(typeof(DataGridViewComboBoxColumn)))
                {
                  combColumn
                      = (DataGridViewComboBoxColumn)
                        (dataGridView1.Columns[column.Name]);
                  setData = (decimal)combColumn.Items
                        .IndexOf(dispTable.Rows[i]
                                [column.DataPropertyName].ToString());
                }
                else
                {
                  decimal num;
                  // For other columns, text that parses as a decimal is sent as a number, for
                  // example "10" becomes 10m. Text that does not parse, such as an empty cell, is
                  // sent as the raw string.
                  if (decimal.TryParse(
                      dispTable.Rows[i][column.DataPropertyName].ToString(),
                      out num))
                  {
                    setData = num;
                  }
                  else
                  {
                    setData = dispTable.Rows[i][column.DataPropertyName]
                              .ToString();
                  }
                }

                // The edited value is collected here. sourceTable takes it only after the send
                // for this row has completed without an error.
                data[column.DataPropertyName] = setData;
              }
            }

            // 設定するパラメータがない場合
            if (data.Count <= 0)
            {
              // 次の行へ
              continue;
            }

            // 設定対象行として登録
            successRows.Add(new int[] { i, 0 });

            // 通信先のIP、ポートを取得
            string ipAddress = (string)remoteExecTable.Rows[i]["IP_Address"];
            // Every device is addressed on this one fixed port, and the IP address is taken from
            // the same row of remoteExecTable.
            int port = 2323;

            // EPC通信クラスのインスタンス生成
            EPCControl EpcControl = new EPCControl(ipAddress, port);

            // ソケット通信を別スレッドで処理する為、
            // EPC通信クラスのインスタンス生成と
            // その結果格納用の変数を定義
            Exception exception = null;
            // The socket exchange runs on its own thread. Any exception is stored in the captured
            // local and rethrown on the UI thread after the thread ends, so the per-row catch
            // blocks below receive it. Only the message of the original exception is carried over.
            Thread trans
                = new Thread(
                     delegate()
                     {
                       try
                       {

                         // ソケット通信を行い、
                         // パラメータ設定
                         EpcControl.ParameterSet(data);
                       }
                       catch (ESRemoteException exp)
                       {
                         // エラーを格納
                         exception = new ESRemoteException(
                                            exp.Message);
                       }
                       catch (Exception exp)
                       {
                         exception = new Exception(exp.Message);
                       }
                       return;
                     }
                  );

            // The thread starts only after the payload is complete, so the dictionary is not
            // changed while the send reads it.
            trans.Start();

            // Instead of a Join, the loop polls every 100 ms and pumps messages. This keeps the
            // form painting and lets the cancel click at the top of this handler run during the
            // send. Other handlers can also run in this window.
            while (trans.IsAlive)
            {
              Thread.Sleep(100);
              Application.DoEvents();
            }

            // 処理結果の例外を判定
            if (exception != null)
            {
              // 例外発生時、呼出元に返すための例外クラスをスロー、
              throw exception;
            }

            // 取得後のパラメータ格納用テーブルにノード情報を更新
            foreach (string key in data.Keys)
            {
              // Once the columns are copied here they compare equal to dispTable. A second write
              // with no new edits therefore sends nothing for this row, while a row whose send
              // threw keeps its differences and is sent again next time.
              sourceTable.Rows[i][key] = dispTable.Rows[i][key];
            }

            // Cancel is honoured only at this point, after a row has succeeded, or in the catch
            // blocks below.
            if (Cansel_Flag == true)
            {
              break;
            }
          }
          catch (ESRemoteException exp)
          {

            // パラメータ設定エラー発生時、該当行に対する処理
            RowsRemoteExceptionSet_error(i, exp);

            // ステータス列の色付け
            RowsRemoteExceptionSet_status(i, exp);

            // When a cancel is pending, the loop breaks before the log call, so this row's error
            // is shown in the grid but not written to the debug log.
            if (Cansel_Flag == true)
            {
              break;
            }

            // 例外が発生した事をログに記録
            Util.Logger.ForDebug.Write(
                                       LogLevel.FatalError,
                                       "ESRemoteException",
                                       "MESSAGE:{0}, STACK:{1}",
                                       exp.Message,
                                       exp.StackTrace);
          } //// catch
          catch (Exception exp)
          {
            // OSなどのエラーの場合、画面上に出力
            MessageBox.Show(exp.Message);

            // Errors that are not ESRemoteException are shown in a message box at once. This
            // happens before the cancel check, so the message appears even when the loop is about
            // to stop.
            if (Cansel_Flag == true)
            {
              break;
            }

            // 例外が発生した事をログに記録
            Util.Logger.ForDebug.Write(
                                       LogLevel.FatalError,
                                       "UnknownException",
                                       "MESSAGE:{0}, STACK:{1}",
                                       exp.Message,
                                       exp.StackTrace);
          }

        } ////

      } ////for

      // successRows receives a row before its send starts, so it includes rows whose send threw;
      // the second element of each entry is always 0 here. Post-processing and error collection
      // run only when rows were recorded. The completion message appears only when both steps
      // return a positive count and no cancel is pending.
      if (successRows.Count != 0)
      {
        // 設定値反映と
        if (SettingAfterProcess(
                Properties.Resources.IDS_EQUO_CMD_SETTING,
                successRows) > 0)
        {
          // エラー情報取得が正常終了した場合、
          if (0 < ErrorMessageProc(Command.WRITE_SETTINGS, successRows))
          {
            if (!Cansel_Flag)
            {
              MessageBox.Show(
                 ESRemoteUtility.Properties.Resources.MSG_FRMMAIN_BTN_SETWRITE,
                 ESRemoteUtility.Properties.Resources.IDS_FRM_MAIN_TEXT,
                 MessageBoxButtons.OK);
            }
          }
        }
      }
      else
      {
        // When no row had a changed column, for example because every edit was set back to its
        // read value, the completion message is still shown unless a cancel was requested.
        if (!Cansel_Flag)
        {
          MessageBox.Show(ESRemoteUtility.Properties.Resources.MSG_FRMMAIN_BTN_SETWRITE,
                          ESRemoteUtility.Properties.Resources.IDS_FRM_MAIN_TEXT,
                          MessageBoxButtons.OK);
        }
      }

      // The flag is cleared so that the next operation does not start out already cancelled.
      Cansel_Flag = false;

      setWindowStatus(MainFormWindowState.parameterSettingsActive);
    }
    /// <summary>
    /// 「終了ボタン」イベント処理
    /// </summary>
    /// <param name="sender">イベントハンドラー</param>
    /// <param name="e">イベント情報</param>
    private void btnExit_Click(object sender, EventArgs e)
    {

      // アプリケーションを終了
      Close();
    }


    /// <summary>
    /// セルの編集開始
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dataGridView1_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
    {
      // copyDispTable runs at the start of every cell edit, before the new value is committed to
      // dispTable.
      copyDispTable();
    }

    /// <summary>
    /// Cellフォーマットイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dataGridView1_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
    {
    }

    /// <summary>
    /// メニュー表示処理
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dataGridView1_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
    {
      // クリックした右クリックの場合
      if (e.Button == MouseButtons.Right && e.ColumnIndex >= 0 && e.RowIndex >= 0)
      {

        // クリックしたセルを選択状態にする
        DataGridViewCell cell = dataGridView1[e.ColumnIndex, e.RowIndex];
        // The cell is selected only for a right-click on a real cell. Header clicks carry index -1
        // and are skipped.
        cell.Selected = true;
      }

      // Unlike the selection above, copyDispTable runs on every mouse-down, for any button and
      // also on headers.
      copyDispTable();
    }

    /// <summary>
    /// Cellの値の変更イベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dataGridView1_CellValueChanged(object sender, DataGridViewCellEventArgs e)
    {
      // 選択しているセル数を取得
      int useSelect = 0;
      // Only selected cells in the changed column are counted; selections in other columns do not
      // make this a multi-cell edit.
      for (int i = 0; i < dataGridView1.Rows.Count; i++)
      {
        // When more than one such cell is selected, the edited row's dispTable value is copied to
        // each selected row that passes isEpcPFDevice, isEditableRow and isValidCell. For example,
        // if rows 0, 2 and 4 are selected and row 2 is edited, rows 0 and 4 receive row 2's value
        // when they pass those checks. If no cell in the column is selected, the error check below
        // does not run.
        if (dataGridView1[e.ColumnIndex, i].Selected)
        {
          //選択されている場合、カウントアップ
          useSelect++;
        }
      }

      // 複数選択時
      if (1 < useSelect)
      {

        // 選択行全てに値を格納
        for (int i = 0; i < dataGridView1.Rows.Count; i++)
        {
          // 行が選択されている場合、
          if (dataGridView1[e.ColumnIndex, i].Selected)
          {
            //一斉設定
            if (isEpcPFDevice(i).Equals(true) && isEditableRow(i)
             && 0 < isValidCell(i, e.ColumnIndex))
            {
              // 変更したものを選択行全てに格納
              dispTable.Rows[i][e.ColumnIndex] = dispTable.Rows[e.RowIndex][e.ColumnIndex];
            }
          }
        }

        // パラメータエラー確認処理
        ParameterErrorCheck(e.ColumnIndex);
      }
      else if (1 == useSelect)
      {
        //単一行の場合、パラメータエラー確認処理を行う
        ParameterErrorCheck(e.ColumnIndex);
      }
    }

    /// <summary>
    /// タブコントロール(PF一覧)Visibleイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dataGridView1_VisibleChanged(object sender, EventArgs e)
    {
      // 未表示だった場合
      if (!viewFlg)
      {
        // 表示状態に更新
        viewFlg = true;

        for (int i = 0; i < remoteExecTable.Rows.Count; i++)
        {
          // viewFlg makes this colouring run only the first time the grid becomes visible. Each
          // row's cells across all columns are then coloured from that row's status text in
          // remoteExecTable.
          Grid1BackColorSet(i,
                            0,
                            dataGridView1.ColumnCount,
                            (string)remoteExecTable.Rows[i]["Status"]);
        }
      }
    }

    /// <summary>
    /// データグリッドビュー２が選択されたときのイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void
       dataGridView2_CellContentClick(
       object sender,
       DataGridViewCellEventArgs e)
    {

      DataGridView dataGridView = (DataGridView)sender;

      // クリックされたのがヘッダーの場合
      if (e.RowIndex < 0)
      {
      }
    }

    /// <summary>
    /// データグリッドビュー２のカレントセルの内容が変更されたときのイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dataGridView2_CellValueChanged(
       object sender,
       DataGridViewCellEventArgs e)
    {

    }

    /// <summary>
    /// データグリッドビュー２の、描画イベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dataGridView2_Paint(object sender, PaintEventArgs e)
    {
      // 選択セルの強調表示を無効にする
      this.dataGridView2.DefaultCellStyle.SelectionBackColor = Color.Transparent;
      // These colours are set again on every paint, so selected cells in grid 2 look the same as
      // unselected ones.
      this.dataGridView2.DefaultCellStyle.SelectionForeColor = SystemColors.ControlText;

    }

    /// <summary>
    /// データグリッドビュー２が選択されたときのイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dataGridView2_SelectionChanged(object sender, EventArgs e)
    {
      // With an empty grid or no current cell there is nothing to deselect. Otherwise the current
      // row is unselected at once, so rows in grid 2 do not stay selected.
      if (dataGridView2.CurrentCell == null)
      {
        return;
      }
      // カレント行の選択状態を解除する。
      dataGridView2.Rows[dataGridView2.CurrentCell.RowIndex].Selected = false;
    }

    #endregion

    #region メインメニュー

    /// <summary>
    /// 「通信設定」メニューの[接続設定]のイベント処理
    /// </summary>
    /// <param name="sender">イベントハンドラ</param>
    /// <param name="e">イベントパラメータ</param>
    private void
        tsmiConnectionSettings_Click(
          object sender,
          EventArgs e)
    {
      // The warning is shown only when there are pending changes, counted with the settings-button
      // caption. Answering No keeps the user on this screen and leaves the edits as they are.
      if (0 < getValidRowCount(
                          Properties.Resources.IDS_FRM_MAIN_TABPAGE_BTN_SETTING))
      {
        // 変更する設定がある場合、「IP接続設定」画面起動時の注意メッセージを表示
        if (DialogResult.No
          == MessageBox.Show(
                Properties.Resources.MSG_FRMMAIN_MNU_CONNECTSETTING_CHECK,
                Properties.Resources.IDS_FRM_MAIN_TEXT,
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Exclamation,
                MessageBoxDefaultButton.Button1))
        {
          // Returning here means mnuCnctSetting_Proc is never called, so the connection screen
          // does not open.
          return;
        }
      }

      // 「IP接続設定」画面起動
      mnuCnctSetting_Proc(WM_APP_WPARA_DISP);
    }

    /// <summary>
    /// 「ファイル」メニューの[保存]のイベント処理
    /// </summary>
    /// <param name="sender">イベントハンドラ</param>
    /// <param name="e">イベントパラメータ</param>
    private void tsmiSaveSettings_Click(object sender, EventArgs e)
    {
      // 中止フラグ初期化
      Cansel_Flag = false;

      // 保存ダイアログの起動パラメータを設定
      this.saveFileDialog1.Filter
          = Properties.Resources.IDS_DLG_SAVE_FILTER;
      // The dialog opens in the user's Personal (Documents) folder.
      this.saveFileDialog1.InitialDirectory
          = System.Environment.GetFolderPath(
                           System.Environment.SpecialFolder.Personal);
      // The filter and title come from resources, so they follow the UI language.
      this.saveFileDialog1.Title
          = Properties.Resources.IDS_DLG_SAVE_TITLE;

      // 保存ダイアログで保存OKの場合
      if (DialogResult.OK == this.saveFileDialog1.ShowDialog())
      {
        // BackGroundThread実装
        bool result = true;
        // The file is written on a worker thread. A new thread does not take the culture set on
        // the UI thread, so the UI culture is chosen again at the start of the delegate.
        Thread tmp_thd
            = new Thread(
                   delegate()
                   {
                     // Any exception inside the delegate is logged and clears result; it does not
                     // reach the UI thread.
                     try
                     {
                       // 言語設定を適切に調整する。
                       // 言語設定ファイルが存在する場合
                       if (File.Exists(Path.Combine(
                               AppDomain.CurrentDomain.BaseDirectory,
                               "LANG_JA")))
                       {
                         // Marker files next to the executable decide the UI culture, checked in
                         // the order JA, EN, ZH-CHS, and the first one found wins. If none exists,
                         // English is set unless the thread's current culture name starts with
                         // "ja" or "zh", in which case the default UI culture is kept.
                         Thread.CurrentThread.CurrentUICulture
                             = new CultureInfo("ja");
                       }
                       else if (File.Exists(Path.Combine(
                                    AppDomain.CurrentDomain.BaseDirectory,
                                    "LANG_EN")))
                       {
                         Thread.CurrentThread.CurrentUICulture
                             = new CultureInfo("en");
                       }
                       else if (File.Exists(Path.Combine(
                                    AppDomain.CurrentDomain.BaseDirectory,
                                    "LANG_ZH-CHS")))
                       {
                         Thread.CurrentThread.CurrentUICulture
                             = new CultureInfo("zh-CHS");
                       }
                       else
                       {
                         // 日本語でも中国語でもない場合
                         if (!Thread.CurrentThread.CurrentCulture.Name.StartsWith("ja")
                             && !Thread.CurrentThread.CurrentCulture.Name.StartsWith("zh"))
                         {
                           // 英語に設定する。
                           Thread.CurrentThread.CurrentUICulture
                               = new CultureInfo("en");
                         }
                       }

                       // dg2 is dispTable itself, not a copy, so the file contains the edited
                       // values rather than the values last read from the devices.
                       DataTable dg2 = this.dispTable;
                       // An existing file is overwritten (append is false). Encoding.Default
                       // matches the encoding the load handler uses to read the file back.
                       using (
                         StreamWriter sw
                            = new StreamWriter(
                                 this.saveFileDialog1.FileName,
                                 false,
                                 Encoding.Default))
                       {
                         // The first line is the format marker with version 1.1. The loader
                         // requires the first two fields of this line and a version below 2, and a
                         // version of 1.1 selects its newer row-matching path.
                         sw.Write("#OMRON,REMOTE_SETTING_TOOL_ES,1.1\r\n");
                         // The header row holds the column names. A name containing a quote,
                         // comma, CR or LF, or starting or ending with a space or tab, is wrapped
                         // in quotes with inner quotes doubled; for example a"b becomes "a""b".
                         for (int i = 0; i < dg2.Columns.Count; i++)
                         {
                           string value = dg2.Columns[i].ColumnName;
                           if (value.IndexOf('\"') > -1 || value.IndexOf(',') > -1 ||
                               value.IndexOf('\r') > -1 || value.IndexOf('\n') > -1 ||
                               value.StartsWith(" ") || value.StartsWith("\t") ||
                               value.EndsWith(" ") || value.EndsWith("\t"))
                           {
                             if (value.IndexOf('\"') > -1)
                             {
                               value = value.Replace("\"", "\"\"");
                             }
                             value = "\"" + value + "\"";
                           }
                           sw.Write(value);
                           // A comma goes after every field except the last, so the header has
                           // exactly as many fields as dispTable has columns.
                           if (i < dg2.Columns.Count - 1)
                           {
                             sw.Write(',');
                           }
                         }
                         // Lines end with CRLF regardless of the platform's default newline.
                         sw.Write("\r\n");

                         // Each data row is written field by field. Table column i is paired with
                         // grid column i by position, which relies on the grid having the same
                         // columns in the same order as dispTable.
                         foreach (DataRow row in dg2.Rows)
                         {
                           for (int i = 0; i < dg2.Columns.Count; i++)
                           {
                             string value = row[i].ToString();

                             // Combo-box cells are written as the index of their text in the item
                             // list, for example "ON" at position 1 is written as "1". Text that
                             // is not in the list is written as an empty field. The loader turns
                             // the index back into text.
                             Type columnType = dataGridView1.Columns[i].GetType();

                             DataGridViewComboBoxColumn combColumn
                                  = new DataGridViewComboBoxColumn();

                             if (columnType.Equals(typeof(DataGridViewComboBoxColumn)))
                             {
                               combColumn = (DataGridViewComboBoxColumn)dataGridView1.Columns[i];

                               int idx = combColumn.Items.IndexOf(row[i].ToString());
                               value = idx == -1 ? "" : idx.ToString();
                             }

                             // The quoting rule is the same one used for the header names, so
                             // TextFieldParser in the loader reads the fields back unchanged.
                             if (value.IndexOf('\"') > -1 || value.IndexOf(',') > -1
                                 || value.IndexOf('\r') > -1 || value.IndexOf('\n') > -1
                                 || value.StartsWith(" ") || value.StartsWith("\t")
                                 || value.EndsWith(" ") || value.EndsWith("\t"))
                             {
                               if (value.IndexOf('\"') > -1)
                               {
                                 value = value.Replace("\"", "\"\"");
                               }
                               value = "\"" + value + "\"";
                             }
                             sw.Write(value);
                             if (i < dg2.Columns.Count - 1)
                             {
                               sw.Write(',');
                             }
                           }
                           // The row is terminated with CRLF, like the header lines.
                           sw.Write("\r\n");
                         }
                       }
                     }
                     catch (Exception ex)
                     {
                       // 例外が発生した事をログに記録

                       Util.Logger.ForDebug.Write(
                                                  LogLevel.FatalError,
                                                  "FileWrite",
                                                  "{0}",
                                                  ex.StackTrace);
                       // Because the writer is disposed by the using block, a file that was partly
                       // written before an error stays on disk.
                       result = false;
                     }
                   }
                );
        // 処理開始
        tmp_thd.Start();

        // 処理終了待ち
        while (tmp_thd.IsAlive)
        {
          // The UI thread polls every 100 ms and pumps messages until the writer thread ends.
          // result is read only after that, so it is final by then.
          Thread.Sleep(100);
          System.Windows.Forms.Application.DoEvents();
        }

        // ファイル出力成功時
        if (result)
        {
          // Success or failure is decided only by result, which becomes false when any exception
          // is raised during the write.
          MessageBox.Show(ESRemoteUtility.Properties.Resources.MSG_FRMMAIN_MNU_SAVE_DONE,
                          ESRemoteUtility.Properties.Resources.IDS_FRM_MAIN_TEXT,
                          MessageBoxButtons.OK);
        }
        else
        {
          // ファイル出力失敗時
          MessageBox.Show(ESRemoteUtility.Properties.Resources.MSG_FRMMAIN_MNU_SAVE_ERR,
                          ESRemoteUtility.Properties.Resources.IDS_FRM_MAIN_TEXT,
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Exclamation);

        }

        // 中止フラグ初期化
        Cansel_Flag = false;
      }
    }

    /// <summary>
    /// 「ファイル」メニューの[読み込み]のイベント処理
    /// </summary>
    /// <param name="sender">イベントハンドラー</param>
    /// <param name="e">イベント情報</param>
    private void tsmiLoadSettings_Click(object sender, EventArgs e)
    {
      // An in-progress cell edit is discarded before the load starts, so an uncommitted value
      // cannot overwrite a loaded one.
      dataGridView1.CancelEdit();
      dataGridView1.EndEdit();

      // 中止フラグ初期化
      Cansel_Flag = false;

      // 読み込み実行前の確認
      if (0 < getValidRowCount(
          Properties.Resources.IDS_FRM_MAIN_TABPAGE_BTN_SETTING)
        && DialogResult.No
                == MessageBox.Show(
                        Properties.Resources.MSG_FRMMAIN_MNU_LOAD_CHECK,
                        Properties.Resources.IDS_FRM_MAIN_TEXT,
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Exclamation,
                        MessageBoxDefaultButton.Button1))
      {
        // Declining the warning cancels the load before the file dialog opens.
        return;
      }

      // settingData receives one column per header name in the file; Columns.Add(name) makes each
      // one a string column. errData collects identifiers of rows that could not be applied. It is
      // filled on the worker thread and inside the Invoke, and read only after the thread ends.
      System.Data.DataTable settingData
          = new System.Data.DataTable();
      List<string> errData = new List<string>();

      // ファイルオープンダイアログの表示
      this.openFileDialog1.FileName = "";
      // The filter, start folder and title mirror the save dialog, with the FileName cleared
      // beforehand.
      this.openFileDialog1.Filter
          = Properties.Resources.IDS_DLG_OPEN_FILTER;
      this.openFileDialog1.InitialDirectory
          = System.Environment.GetFolderPath(
                    System.Environment.SpecialFolder.Personal);
      this.openFileDialog1.Title
          = Properties.Resources.IDS_DLG_OPEN_TITLE;

      // ファイルオープンが成功の場合
      if (DialogResult.OK == openFileDialog1.ShowDialog())
      {
        // 編集手順可否用結果格納用の変数
        bool result = true;

        // ワークスレッドでデータのインポートを行う。
        Thread tmp_thd
            = new Thread(
                  delegate()
                  {
                    // Format errors are raised as exceptions inside this try and all end in the
                    // catch, which sets result to false.
                    try
                    {
                      // 言語設定を適切に調整する。
                      // 言語設定ファイルが存在する場合
                      if (File.Exists(Path.Combine(
                              AppDomain.CurrentDomain.BaseDirectory,
                              "LANG_JA")))
                      {
                        // The UI culture is chosen from the same marker-file rules as the save
                        // thread, so resource messages raised here use the same language.
                        Thread.CurrentThread.CurrentUICulture
                            = new CultureInfo("ja");
                      }
                      else if (File.Exists(Path.Combine(
                                   AppDomain.CurrentDomain.BaseDirectory,
                                   "LANG_EN")))
                      {
                        Thread.CurrentThread.CurrentUICulture
                            = new CultureInfo("en");
                      }
                      else if (File.Exists(Path.Combine(
                                   AppDomain.CurrentDomain.BaseDirectory,
                                   "LANG_ZH-CHS")))
                      {
                        Thread.CurrentThread.CurrentUICulture
                            = new CultureInfo("zh-CHS");
                      }
                      else
                      {
                        // 日本語でも中国語でもない場合
                        if (!Thread.CurrentThread.CurrentCulture.Name.StartsWith("ja")
                            && !Thread.CurrentThread.CurrentCulture.Name.StartsWith("zh"))
                        {
                          // 英語に設定する。
                          Thread.CurrentThread.CurrentUICulture
                              = new CultureInfo("en");
                        }
                      }

                      // ver is declared outside the parser block because the Invoke delegate uses
                      // it later to pick a matching rule.
                      decimal ver;

                      // CSVファイルを読み込む
                      using (TextFieldParser parser
                        = new TextFieldParser(
                                this.openFileDialog1.FileName,
                                System.Text.Encoding.Default))
                      {
                        // 区切形式を指定する
                        parser.TextFieldType
                          = Microsoft.VisualBasic.FileIO.FieldType.Delimited;
                        // Fields are comma-delimited. TextFieldParser also removes the quotes
                        // added by the save handler and turns doubled quotes back into single
                        // ones.
                        parser.SetDelimiters(new string[] { "," });

                        // ヘッダー行を読み込む
                        string[] fields = parser.ReadFields();
                        // The marker line must have at least three fields, and its first two must
                        // match the marker written by the save handler. An empty file makes
                        // ReadFields return null, so the Length access throws, and the load ends
                        // with result false.
                        if ((3 > fields.Length)
                            || ("#OMRON" != fields[0].Trim())
                            || ("REMOTE_SETTING_TOOL_ES"
                                    != fields[1].Trim()))
                        {
                          // データの書式エラー
                          throw new Exception(
                              ESRemoteUtility.Properties.Resources.EXC_FRMMAIN_MNU_LOAD_FORMAT_ERR);
                        }

                        // The version is parsed with the invariant culture, so "1.1" reads as 1.1
                        // whatever the system's decimal separator. Text that is not numeric is a
                        // format error.
                        if (!Decimal.TryParse(fields[2].Trim(),
                                              NumberStyles.Number,
                                              CultureInfo.InvariantCulture,
                                              out ver))
                        {
                          // データの書式エラー
                          throw new Exception(
                              ESRemoteUtility.Properties.Resources.EXC_FRMMAIN_MNU_LOAD_FORMAT_ERR);
                        }
                        // Versions of 2 or above are rejected, so the accepted versions are those
                        // below 2, such as 1.0, 1.1 or 1.5.
                        if (2 <= ver)
                        {
                          throw new Exception(
                              ESRemoteUtility.Properties.Resources.EXC_FRMMAIN_MNU_LOAD_FORMAT_ERR);
                        }

                        // カラム名を読み込む
                        fields = parser.ReadFields();

                        // 旧Ver1.0形式
                        if (1 >= ver)
                        {
                          // 旧カラム名->新カラム名に変換
                          for (int c = 0; c < fields.Length; c++)
                          {
                            // Files with version 1 or lower use older header names, which
                            // ConvertDispTableColumnName maps to dispTable column names before
                            // they are checked.
                            fields[c] = ConvertDispTableColumnName(fields[c]);
                          }
                        }

                        // 表示用テーブルに存在しないカラム名の場合はエラー
                        foreach (string field in fields)
                        {
                          // A single unknown column name aborts the whole load with a format
                          // error. A duplicate name makes Columns.Add throw, which also aborts the
                          // load.
                          if (!dispTable.Columns.Contains(field))
                          {
                            // データの書式エラー
                            throw new Exception(
                                ESRemoteUtility.Properties.Resources.EXC_FRMMAIN_MNU_LOAD_FORMAT_ERR);
                          }
                          settingData.Columns.Add(field);
                        }

                        // 1行ずつ読み込む
                        while (!parser.EndOfData)
                        {
                          // A data row with the wrong number of fields is not applied; its second
                          // field is recorded in errData instead.
                          fields = parser.ReadFields();

                          // カラム数があっていない場合
                          if (fields.Length != settingData.Columns.Count)
                          {
                            errData.Add(fields[1].ToString());
                          }
                          else
                          {
                            // カラム数があっている場合は
                            // データテーブルの行に格納
                            settingData.Rows.Add(fields);
                          }
                        }
                      } //// using

                      // ファイル使用後、全て一致するかチェック
                      // The grid-bound table and grid styles are updated on the UI thread.
                      this.Invoke((MethodInvoker)delegate
                      {
                      // This block runs on the UI thread through Invoke, and the worker waits for
                      // it to finish. Control.Invoke passes any exception thrown here back to the
                      // worker's catch. Each CSV row is applied to the first editable display row
                      // that matches it.
                      foreach (DataRow row_ in settingData.Rows)
                      {
                        // columnMatch stays false when no editable display row matches this CSV
                        // row, and the row is then reported at the end.
                        bool columnMatch = false;

                        // CSV格納行 と
                        // 表示用テーブルの行が一致するか
                        for (int g = 0;
                                 g < dispTable.Rows.Count; g++)
                        {
                          // 編集する権限がある場合
                          if (isEditableRow(g))
                          {
                            // Ver1.1以降の形式
                            if (ver >= 1.1M)
                            {
                              // 3列目の値が一致しない場合は次の行へ
                              if (dispTable.Rows[g][2].ToString().TrimEnd(new char[] { '\0' }).Trim()
                                != row_[2].ToString().TrimEnd(new char[] { '\0' }).Trim())
                              {
                                // For version 1.1 and above, a row matches only when column index
                                // 2 is equal on both sides after trailing NUL characters and
                                // surrounding whitespace are removed; otherwise the next display
                                // row is tried.
                                continue;
                              }

                              // Only grid columns that also appear in the file are touched. A
                              // value is written only when isValidCell returns a positive value
                              // and isValidData accepts the raw file text.
                              foreach (DataGridViewColumn column in dataGridView1.Columns)
                              {
                                // カラムがCSVデータの列に含まれているか
                                if (row_.Table.Columns.Contains(
                                     column.DataPropertyName))
                                {
                                  // The cast to string holds because every settingData column was
                                  // added by name only, which makes it a string column.
                                  string tgValue = ((string)row_[column.DataPropertyName]);

                                  // セルが有効、且つ
                                  // 有効な値の場合
                                  if (0 < (isValidCell(g, column.Index))
                                    && isValidData(g,
                                                   column.Index,
                                                   tgValue))
                                  {
                                    Type columnType = column.GetType();

                                    DataGridViewComboBoxColumn comboColumn
                                      = new DataGridViewComboBoxColumn();

                                    if (columnType.Equals(
                                            typeof(DataGridViewComboBoxColumn)))
                                    {
                                      // In this format the file holds the combo index, so it is
                                      // parsed and replaced by the item text; for example "1"
                                      // becomes the second item.
                                      comboColumn
                                          = (DataGridViewComboBoxColumn)column;

                                      // インデックスから表示文字列に変換
                                      tgValue
                                          = comboColumn.Items[int.Parse(
                                                (string)row_[
                                                  column.DataPropertyName])]
                                                .ToString();
                                    }
                                    // 検出したファイルのデータの値で、
                                    // アプリケーションの
                                    // パラメータ格納用テーブルを更新する
                                    dispTable.Rows[g][column.Index]
                                      = tgValue;

                                    // 取得した時点の値と、
                                    // ロードした値が異なる場合は
                                    // Cellの色を変更
                                    if ((string)sourceTable.Rows[g][column.Index]
                                      != (string)dispTable.Rows[g][column.Index])
                                    {
                                      // A cell whose loaded value differs from sourceTable gets
                                      // the highlight colour and a cell that equals it is set back
                                      // to white. The highlighted cells are the ones the next
                                      // write will send.
                                      dataGridView1[column.Index, g].Style.BackColor
                                        = System.Drawing.Color.FromArgb(
                                            0xFF, 0xCC, 0x99);
                                    }
                                    else
                                    {
                                      dataGridView1[column.Index, g].Style.BackColor
                                        = System.Drawing.Color.White;
                                    }
                                  }
                                }
                              }

                              // Once a display row has taken this CSV row, the search stops. If
                              // several CSV rows match the same device, the later row's values
                              // overwrite the earlier ones.
                              columnMatch = true;
                              break;
                            }
                            // 旧形式の場合、2列目と4列目の値で照合する
                            else if (dispTable.Rows[g][1].ToString()
                                == row_[1].ToString()
                                && dispTable.Rows[g][3].ToString()
                                == row_[2].ToString())
                            {
                              // For files older than 1.1, display columns 1 and 3 are compared
                              // with CSV columns 1 and 2 as plain strings, without trimming.
                              foreach (DataGridViewColumn column in dataGridView1.Columns)
                              {
                                // カラムがCSVデータの列に含まれているか
                                if (row_.Table.Columns.Contains(
                                        column.DataPropertyName))
                                {
                                  // ToString is used here, while the newer branch uses a direct
                                  // string cast; for these string columns both give the same text.
                                  string tgValue = row_[column.DataPropertyName].ToString();

                                  Type columnType = column.GetType();

                                  DataGridViewComboBoxColumn comboColumn
                                    = new DataGridViewComboBoxColumn();

                                  if (columnType.Equals(
                                          typeof(DataGridViewComboBoxColumn)))
                                  {
                                    // Older files hold combo text, so IndexOf turns it into an
                                    // index string, for example "ON" at position 1 gives "1".
                                    // isValidData then checks the same index form as in the newer
                                    // branch.
                                    comboColumn
                                        = (DataGridViewComboBoxColumn)column;

                                    // 表示文字列をインデックスに変換
                                    tgValue
                                        = comboColumn.Items.IndexOf(tgValue).ToString();
                                  }

                                  // セルが有効、且つ
                                  // 有効な値の場合
                                  if (0 < (isValidCell(g, column.Index))
                                    && isValidData(g,
                                                   column.Index,
                                                   tgValue))
                                  {
                                    // After validation the index is turned back into the item
                                    // text, because dispTable stores combo text.
                                    if (columnType.Equals(
                                            typeof(DataGridViewComboBoxColumn)))
                                    {
                                      // インデックスから表示文字列に変換
                                      tgValue
                                          = comboColumn.Items[int.Parse(tgValue)].ToString();
                                    }
                                    // 検出したファイルのデータの値で、
                                    // アプリケーションの
                                    // パラメータ格納用テーブルを更新する
                                    dispTable.Rows[g][column.Index]
                                      = tgValue;

                                    // 取得した時点の値と、
                                    // ロードした値が異なる場合は
                                    // Cellの色を変更
                                    if ((string)sourceTable.Rows[g][column.Index]
                                      != (string)dispTable.Rows[g][column.Index])
                                    {
                                      // The highlight rule is the same as in the newer branch:
                                      // cells that differ from sourceTable are coloured and cells
                                      // that equal it are white.
                                      dataGridView1[column.Index, g].Style.BackColor
                                        = System.Drawing.Color.FromArgb(
                                            0xFF, 0xCC, 0x99);
                                    }
                                    else
                                    {
                                      dataGridView1[column.Index, g].Style.BackColor
                                        = System.Drawing.Color.White;
                                    }
                                  }
                                }
                              }

                              // A CSV row that no editable display row matches is reported through
                              // its second field, so the message can show the same kind of
                              // identifier as a row with the wrong field count.
                              columnMatch = true;
                              break;
                            }
                          }
                        }
                        // CSV格納行 と
                        // 対応する表示用テーブルの行が見つからなかった場合
                        if (!columnMatch)
                        {
                          // エラー対象へ
                          errData.Add(row_[1].ToString());
                        }
                      } // foreach
                      });
                    }
                    catch (Exception ex)
                    {
                      // Any failure here is logged and clears result, including one passed back
                      // through Invoke; rows applied before the failure keep their new values.
                      Util.Logger.ForDebug.Write(
                        LogLevel.FatalError,
                        "FileWrite",
                        "{0}",ex.StackTrace);
                      // With result false and errData empty, the UI thread shows the load-failed
                      // message instead of the success message.
                      result = false;

                    }
                  }
                );

        // 処理開始
        tmp_thd.Start();

        // 処理終了待ち
        while (tmp_thd.IsAlive)
        {
          // The UI thread polls every 100 ms and pumps messages until the reader thread and its
          // Invoke call have both finished.
          Thread.Sleep(100);
          System.Windows.Forms.Application.DoEvents();
        }

        // The flag is cleared only after the load has finished.
        Cansel_Flag = false;

        // When any row was rejected, the message lists their identifiers, one per line, and this
        // takes priority over the result check. The success message therefore appears only when
        // errData is empty and result is true.
        if (0 < errData.Count)
        {
          string message = ESRemoteUtility.Properties.Resources.MSG_FRMMAIN_MNU_LOAD_ERR;
          foreach (String edt in errData)
          {
            // Each identifier is followed by CRLF, so the message ends with an empty line.
            message += edt;
            message += "\r\n";
          }
          MessageBox.Show(
             message,
             ESRemoteUtility.Properties.Resources.IDS_FRM_MAIN_TEXT,
             MessageBoxButtons.OK,
             MessageBoxIcon.Exclamation);
        }
        else
        {
          // ファイル読込成功時
          if (result)
          {
            // Success here means every CSV row was accepted and matched; cells the validity checks
            // rejected do not count as errors.
            MessageBox.Show(ESRemoteUtility.Properties.Resources.MSG_FRMMAIN_MNU_LOAD_DONE,
                            ESRemoteUtility.Properties.Resources.IDS_FRM_MAIN_TEXT,
                            MessageBoxButtons.OK);
          }
          else
          {
            // This message covers a failure that left no row-level errors, such as a bad marker
            // line or an unknown column name.
            MessageBox.Show(
             ESRemoteUtility.Properties.Resources.MSG_FRMMAIN_MNU_LOAD_ALLERR,
             ESRemoteUtility.Properties.Resources.IDS_FRM_MAIN_TEXT,
             MessageBoxButtons.OK,
             MessageBoxIcon.Exclamation);
          }
        }
      }
    }

    /// <summary>
    /// 「ファイル」メニューの[終了]のイベント処理
    /// </summary>
    /// <param name="sender">イベントハンドラー</param>
    /// <param name="e">イベント情報</param>
    private void tsmiExit_Click(object sender, EventArgs e)
    {

      // アプリケーションを終了
      Close();
    }

    #endregion

    #region ドロップダウンメニュー(パラメータ編集)

    /// <summary>
    /// データグリッドビュー1、計測周期、メニュークリックイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void cmsMeasurementCycle_ItemClicked(
       object sender,
       ToolStripItemClickedEventArgs e)
    {

      // クリック地点に、現在表示されているメニューからクリックされたアイテムのX座標を取得
      int x = e.ClickedItem.Owner.Left - Location.X - tabControl1.Margin.Left
                                       - tabParameterSetting.Margin.Left
                                       - dataGridView1.Margin.Left
                                       - dataGridView1.Location.X;
      // The menu's screen position is turned into grid coordinates by subtracting the form
      // location, the non-client height (Size minus ClientSize), the label and menu strip heights,
      // the margins and the grid location; x above subtracts the left offsets the same way. The
      // menu's top-left corner stands in for the right-clicked point. For example,
      // 400-100-30-20-24-9-10 gives y = 207.
      int y = e.ClickedItem.Owner.Top - Location.Y - (Size.Height - ClientSize.Height)
                                      - label1.Size.Height - menuStrip1.Size.Height
                                      - tabControl1.Margin.Top
                                      - tabParameterSetting.Margin.Top
                                      - dataGridView1.Margin.Top
                                      - dataGridView1.Location.Y;

      // A point that falls outside any row gives RowIndex -1, and that is clamped to row 0.
      // ColumnIndex is passed on unchanged.
      DataGridView.HitTestInfo info = dataGridView1.HitTest(x, y);
      int row_ = info.RowIndex;
      if (row_ < 0)
      {
        row_ = 0;
      }
      int column_ = info.ColumnIndex;

      // The item text is stored only when isValidCell returns a positive value. Setting Value
      // raises CellValueChanged, so the multi-cell copy and the error check run as they do for a
      // typed edit.
      if (0 < isValidCell(row_, column_))
      {
        // クリックされたアイテムのテキスト文字列を、
        // 右クリックで指定した座標に入っていたセルに格納する
        dataGridView1[column_, row_].Value = e.ClickedItem.Text;
      }
    }

    /// <summary>
    /// データグリッドビュー1、計測モード、メニュークリックイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void cmsMeasurementMode_ItemClicked(
        object sender,
        ToolStripItemClickedEventArgs e)
    {

      // クリック地点に、現在表示されているメニューからクリックされたアイテムのX座標を取得
      int x = e.ClickedItem.Owner.Left - Location.X - tabControl1.Margin.Left
                                       - tabParameterSetting.Margin.Left
                                       - dataGridView1.Margin.Left
                                       - dataGridView1.Location.X;
      // The position arithmetic is the same as in the measurement-cycle handler; only the menu
      // that raises the event differs.
      int y = e.ClickedItem.Owner.Top - Location.Y - (Size.Height - ClientSize.Height)
                                      - label1.Size.Height - menuStrip1.Size.Height
                                      - tabControl1.Margin.Top
                                      - tabParameterSetting.Margin.Top
                                      - dataGridView1.Margin.Top
                                      - dataGridView1.Location.Y;

      // The same hit test is used, including clamping a missing row to row 0.
      DataGridView.HitTestInfo info = dataGridView1.HitTest(x, y);
      int row_ = info.RowIndex;
      if (row_ < 0)
      {
        row_ = 0;
      }
      int column_ = info.ColumnIndex;

      // Only cells that isValidCell accepts receive the menu text, and the value-changed handling
      // then applies to them.
      if (0 < isValidCell(row_, column_))
      {
        // クリックされたアイテムのテキスト文字列を、
        // 右クリックで指定した座標に入っていたセルに格納する
        dataGridView1[column_, row_].Value = e.ClickedItem.Text;
      }
    }

    /// <summary>
    /// データグリッドビュー1、記録形態、メニュークリックイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void cmsRecordingMode_ItemClicked(
        object sender,
        ToolStripItemClickedEventArgs e)
    {

      // クリック地点に、現在表示されているメニューからクリックされたアイテムのX座標を取得
      int x = e.ClickedItem.Owner.Left - Location.X - tabControl1.Margin.Left
                                       - tabParameterSetting.Margin.Left
                                       - dataGridView1.Margin.Left
                                       - dataGridView1.Location.X;
      // The same computation of the right-clicked point from the menu's position is used here.
      int y = e.ClickedItem.Owner.Top - Location.Y - (Size.Height - ClientSize.Height)
                                      - label1.Size.Height - menuStrip1.Size.Height
                                      - tabControl1.Margin.Top
                                      - tabParameterSetting.Margin.Top
                                      - dataGridView1.Margin.Top
                                      - dataGridView1.Location.Y;

      DataGridView.HitTestInfo info = dataGridView1.HitTest(x, y);
      int row_ = info.RowIndex;
      if (row_ < 0)
      {
        row_ = 0;
      }
      int column_ = info.ColumnIndex;

      // As in the other menus, the text is written only to a cell that isValidCell accepts.
      if (0 < isValidCell(row_, column_))
      {
        // クリックされたアイテムのテキスト文字列を、
        // 右クリックで指定した座標に入っていたセルに格納する
        dataGridView1[column_, row_].Value = e.ClickedItem.Text;
      }
    }

    /// <summary>
    /// データグリッドビュー1、記録ON/OFF、メニュークリックイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void cmsOnOff_ItemClicked(
        object sender,
        ToolStripItemClickedEventArgs e)
    {

      // クリック地点に、現在表示されているメニューからクリックされたアイテムのX座標を取得
      int x = e.ClickedItem.Owner.Left - Location.X - tabControl1.Margin.Left
                                       - tabParameterSetting.Margin.Left
                                       - dataGridView1.Margin.Left
                                       - dataGridView1.Location.X;
      // The same computation of the right-clicked point is used for the ON/OFF menu.
      int y = e.ClickedItem.Owner.Top - Location.Y - (Size.Height - ClientSize.Height)
                                      - label1.Size.Height - menuStrip1.Size.Height
                                      - tabControl1.Margin.Top
                                      - tabParameterSetting.Margin.Top
                                      - dataGridView1.Margin.Top
                                      - dataGridView1.Location.Y;

      DataGridView.HitTestInfo info = dataGridView1.HitTest(x, y);
      int row_ = info.RowIndex;
      if (row_ < 0)
      {
        row_ = 0;
      }
      int column_ = info.ColumnIndex;

      // The menu item's text becomes the cell value only when isValidCell accepts the cell.
      if (0 < isValidCell(row_, column_))
      {
        // クリックされたアイテムのテキスト文字列を、
        // 右クリックで指定した座標に入っていたセルに格納する
        dataGridView1[column_, row_].Value = e.ClickedItem.Text;
      }
    }

    /// <summary>
    /// データグリッドビュー1、積算リセット、メニュークリックイベント
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void cmsIntegrationReset_ItemClicked(
      object sender,
      ToolStripItemClickedEventArgs e)
    {

      // クリック地点に、現在表示されているメニューからクリックされたアイテムのX座標を取得
      int x = e.ClickedItem.Owner.Left - Location.X - tabControl1.Margin.Left
                 - tabParameterSetting.Margin.Left
                 - dataGridView1.Margin.Left
                 - dataGridView1.Location.X;
      // The same position arithmetic is used, written with shorter indentation.
      int y = e.ClickedItem.Owner.Top - Location.Y - (Size.Height - ClientSize.Height)
                 - label1.Size.Height - menuStrip1.Size.Height
                 - tabControl1.Margin.Top
                 - tabParameterSetting.Margin.Top
                 - dataGridView1.Margin.Top
                 - dataGridView1.Location.Y;

      DataGridView.HitTestInfo info = dataGridView1.HitTest(x, y);
      int row_ = info.RowIndex;
      if (row_ < 0)
      {
        row_ = 0;
      }
      int column_ = info.ColumnIndex;

      // The clicked item's text is stored only when isValidCell accepts the cell, and it then
      // follows the usual value-changed path.
      if (0 < isValidCell(row_, column_))
      {
        // クリックされたアイテムのテキスト文字列を、
        // 右クリックで指定した座標に入っていたセルに格納する
        dataGridView1[column_, row_].Value = e.ClickedItem.Text;
      }
    }

    #endregion
  }
}
