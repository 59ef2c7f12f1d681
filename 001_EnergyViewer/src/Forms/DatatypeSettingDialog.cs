/*
 * Lets the user edit the data types stored in the SQLite table T_Datatype through a grid. When the
 * dialog is shown, it loads the data type IDs used by T_Channel and every T_Datatype row, turns
 * the stored summary codes into display names, appends a blank placeholder row, binds the table to
 * the grid and swaps in checkbox and combo box columns. Starting an edit in the placeholder
 * appends another blank row, so the save and delete loops stop at the last grid row. On OK, after
 * confirmation and a non-empty check, one transaction deletes every T_Datatype row and inserts
 * each remaining grid row, giving new rows a GUID and turning display names back into codes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Resources;
using System.Drawing;
using System.Data;
using System.Data.SQLite;
using EnergyViewer.Common;
using EnergyViewer.Properties;

namespace EnergyViewer.Forms
{
    public partial class DatatypeSettingDialog : Form
    {
        //--------------------------------------------------
        //定数定義
        //--------------------------------------------------
        private enum DataTypeColumns
        {
            /// <summary>
            /// The numbers are grid column indexes and also row item indexes of the bound table.
            /// They hold only while the column order in getDataTypeTable, the SQL aliases, and
            /// SetStyle's insert-then-remove column swaps stay in this same order.
            /// </summary>
            DataType = 0,
            Unit = 1,
            DecimalPoint = 2,
            Logarithmic = 3,
            Energy = 4,
            Summary = 5,
            DataTypeId = 6,
            ModifyFlag = 7,
            ViewOrder = 8,
        }

        /// <summary>
        /// Codes stored in T_Datatype.channel_column. Shown turns them into the LIST_NAME_* display
        /// names, and OkButton_Click turns them back before each insert.
        /// </summary>
        private const string ZEKISAN = "sum";
        private const string HEIKIN = "ave";
        private const string SAIDAI = "max";
        private const string SAISYOU = "min";
        /// <summary>
        /// Flags are saved as the strings "1" and "0". A modify flag of "0" marks a row whose label
        /// and energy flag are locked and which cannot be deleted.
        /// </summary>
        private const string FLAG_ON = "1";
        private const string FLAG_OFF = "0";
        /// <summary>
        /// Matches bool.ToString() for a checked checkbox cell bound to a bool column. The save
        /// loop compares the cell text with this value to pick FLAG_ON or FLAG_OFF.
        /// </summary>
        private const string CHECK_BOX_ON = "True";

        //--------------------------------------------------
        //メンバ変数
        //--------------------------------------------------
        private string COLUMN_NAME_DATA_TYPE = Resources.IDS_FRM_DATATYPESETTING_GRID_COL_DATATYPE;
        /// <summary>
        /// These resource strings serve as DataTable column names, as SQL column aliases in
        /// getDataTypeTable, and as keys for the grid column lookups in SetStyle. All three uses
        /// must agree.
        /// </summary>
        private string COLUMN_NAME_UNIT = Resources.IDS_FRM_DATATYPESETTING_GRID_COL_UNIT;
        private string COLUMN_NAME_DECIMAL_POINT = Resources.IDS_FRM_DATATYPESETTING_GRID_COL_DECIMAL_POINT;
        private string COLUMN_NAME_LOGARITHMIC = Resources.IDS_FRM_DATATYPESETTING_GRID_COL_LOGARITHMIC;
        private string COLUMN_NAME_ENERGY = Resources.IDS_FRM_DATATYPESETTING_GRID_COL_ENERGY;
        private string COLUMN_NAME_SUMMARY = Resources.IDS_FRM_DATATYPESETTING_GRID_COL_SUMMARY;
        /// <summary>
        /// Names of the hidden columns come as fixed strings, not resources. COLUMN_NAME_DATA_ID is
        /// also the only column of the channel table, which DeleteMenuItem_Click queries by this
        /// name.
        /// </summary>
        private string COLUMN_NAME_DATA_ID = "データ種別ID";
        private string COLUMN_NAME_MODIFY_FLAG = "変更可能フラグ";
        private string COLUMN_NAME_VIEW_ORDER = "表示順";

        /// <summary>
        /// Display texts in the summary combo box. A cell holding any other text is saved as the
        /// "min" code.
        /// </summary>
        private string LIST_NAME_SUM = Resources.IDS_FRM_DATATYPESETTING_LIST_SUM;
        private string LIST_NAME_AVE = Resources.IDS_FRM_DATATYPESETTING_LIST_AVE;
        private string LIST_NAME_MAX = Resources.IDS_FRM_DATATYPESETTING_LIST_MAX;
        private string LIST_NAME_MIN = Resources.IDS_FRM_DATATYPESETTING_LIST_MIN;

        /// <summary>
        /// datatypes is the table bound to the grid, and AddRow appends to it. channels is read
        /// only for the in-use check before a delete.
        /// </summary>
        private DataTable datatypes = new DataTable();
        private DataTable channels = new DataTable();

        //--------------------------------------------------
        //初期化関数
        //--------------------------------------------------
        public DatatypeSettingDialog()
        {
            // ResourceSetting writes to controls that InitializeComponent creates, so it must run
            // second.
            InitializeComponent();
            ResourceSetting();
        }

        /// <summary>
        /// OKボタン押下時の処理です。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OkButton_Click(object sender, EventArgs e)
        {
            string dataTypeId = string.Empty;
            string strDataType = string.Empty;
            string strDecimalPoint = string.Empty;
            string strRealChkBox = string.Empty;
            string strLogChkBox = string.Empty;
            string energyFlg = string.Empty;
            string logarithmicFlg = string.Empty;
            string convIndex = string.Empty;

            // Answering No returns with the grid and database unchanged. Nothing below runs
            // without a Yes.
            DialogResult result = MessageBox.Show(Resources.IDS_MSG_WARNNING24, Resources.IDS_MSG_TITLE_APP, MessageBoxButtons.YesNo);
            if (result == DialogResult.No)
            {
                return;
            }
            else
            {
                // First pass: it only validates, so an empty label or decimal place count stops
                // the save before the database is opened.
                foreach (DataGridViewRow grdRow in this.DatatypeGrid.Rows)
                {
                    // The last grid row is the blank placeholder kept by AddRow. Stopping here
                    // keeps it out of both validation and the insert.
                    if (grdRow.Index == this.DatatypeGrid.Rows.Count - 1)
                    {
                        //最終行の末尾を超えた場合は無視
                        break;
                    }

                    //データグリッドのデータ種別と小数点桁数を取得
                    strDataType = grdRow.Cells[(int)DataTypeColumns.DataType].Value.ToString();
                    // The unit is not checked, so an empty unit is saved as an empty string.
                    strDecimalPoint = grdRow.Cells[(int)DataTypeColumns.DecimalPoint].Value.ToString();

                    // ValidateTextControl shows the warning itself. Here the offending cell is
                    // only focused and opened for editing, and the method returns at the first
                    // empty cell found.
                    if (!ValidateTextControl(strDataType))
                    {
                        this.DatatypeGrid.CurrentCell = grdRow.Cells[(int)DataTypeColumns.DataType];
                        this.DatatypeGrid.BeginEdit(true);
                        return;
                    }
                    if (!ValidateTextControl(strDecimalPoint))
                    {
                        this.DatatypeGrid.CurrentCell = grdRow.Cells[(int)DataTypeColumns.DecimalPoint];
                        this.DatatypeGrid.BeginEdit(true);
                        return;
                    }
                }

                ((DataTable)this.DatatypeGrid.DataSource).AcceptChanges();

                // The connection is opened per save on the path held by XDBFileUtil.CurrentDB, the
                // same source that Shown loaded from.
                using (SQLiteConnection cnn = new SQLiteConnection("Data Source=" + XDBFileUtil.CurrentDB))
                {
                    SQLiteTransaction trn = null;
                    try
                    {
                        //DBオープン
                        cnn.Open();

                        //トランザクション開始
                        trn = cnn.BeginTransaction();

                        // The delete and all inserts share one transaction on the same connection.
                        // If any insert throws before Commit, disposing the transaction rolls back
                        // the delete, and the old rows remain.
                        deleteDataTypeTable(cnn);
                        foreach (DataGridViewRow grdRow in this.DatatypeGrid.Rows)
                        {
                            if (grdRow.Index == this.DatatypeGrid.Rows.Count - 1)
                            {
                                //最終行の末尾を超えた場合は無視
                                break;
                            }

                            // Values are read from the grid cells, not from datatypes. Rows
                            // removed through the delete menu are therefore absent here, and the
                            // full delete above drops them from the database.
                            dataTypeId = grdRow.Cells[(int)DataTypeColumns.DataTypeId].Value.ToString();
                            strDataType = grdRow.Cells[(int)DataTypeColumns.DataType].Value.ToString();
                            strLogChkBox = grdRow.Cells[(int)DataTypeColumns.Logarithmic].Value.ToString();
                            strRealChkBox = grdRow.Cells[(int)DataTypeColumns.Energy].Value.ToString();
                            
                            if (dataTypeId.Equals(string.Empty))
                            {
                                // New rows come from AddRow with an empty ID. The GUID is written
                                // back into the cell, and insertDataTypeTable reads the ID from
                                // that cell. A retried save then reuses the same GUID.
                                grdRow.Cells[(int)DataTypeColumns.DataTypeId].Value = System.Guid.NewGuid().ToString();
                            }
                            if (strRealChkBox.Equals(CHECK_BOX_ON))
                            {
                                energyFlg = FLAG_ON; //実効値フラグ
                            }
                            else
                            {
                                energyFlg = FLAG_OFF;
                            }
                            if (strLogChkBox.Equals(CHECK_BOX_ON))
                            {
                                logarithmicFlg = FLAG_ON; //対数表示フラグ
                            }
                            else
                            {
                                logarithmicFlg = FLAG_OFF;
                            }
                            //DBに格納する値に合わせて総和等の日本語を変換
                            convIndex = grdRow.Cells[(int)DataTypeColumns.Summary].Value.ToString();
                            // The cell is overwritten in place with the stored code, so a save
                            // that is tried again reads that code. Any text other than the sum,
                            // average or maximum name or code is saved as "min".
                            if (convIndex.Equals(LIST_NAME_SUM) || convIndex.Equals(ZEKISAN))
                            {
                                grdRow.Cells[(int)DataTypeColumns.Summary].Value = ZEKISAN;
                            }
                            else if (convIndex.Equals(LIST_NAME_AVE) || convIndex.Equals(HEIKIN))
                            {
                                grdRow.Cells[(int)DataTypeColumns.Summary].Value = HEIKIN;
                            }
                            else if (convIndex.Equals(LIST_NAME_MAX) || convIndex.Equals(SAIDAI))
                            {
                                grdRow.Cells[(int)DataTypeColumns.Summary].Value = SAIDAI;
                            }
                            else
                            {
                                grdRow.Cells[(int)DataTypeColumns.Summary].Value = SAISYOU;
                            }
                            // The summary cell now holds a code such as "ave", which
                            // insertDataTypeTable stores as channel_column.
                            insertDataTypeTable(cnn, grdRow, energyFlg, logarithmicFlg);
                        }

                        //トランザクションコミット
                        trn.Commit();
                    }
                    finally
                    {
                        if (trn != null)
                        {
                            trn.Dispose();
                        }
                    }
                    // This is reached only after Commit, because an exception from the try block
                    // passes through finally and leaves the handler. In that case the dialog stays
                    // open.
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
            }
        }
        /// <summary>
        /// キャンセルボタン押下時の処理です。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CloseButton_Click(object sender, EventArgs e)
        {
            // Closes without touching the database. Edits made to the grid and to datatypes are
            // discarded with the dialog.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// 各セルのキーイベント制御。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DatatypeGrid_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            // Only text cells get a key filter. The checkbox and combo box columns set by SetStyle
            // use other editing controls and are skipped.
            if (e.Control is DataGridViewTextBoxEditingControl) // DataGridViewTextBoxEditingControl
            {
                DataGridView dgv = (DataGridView)sender;
                DataGridViewTextBoxEditingControl control = (DataGridViewTextBoxEditingControl)e.Control;

                // 一旦全部外してから付け直す。
                control.KeyPress -= new KeyPressEventHandler(OnKeyPressDataType);
                // The grid reuses one text editing control across text cells. A handler left from
                // the last edited column would keep applying its limit in the current one.
                control.KeyPress -= new KeyPressEventHandler(OnKeyPressUnit);
                control.KeyPress -= new KeyPressEventHandler(OnKeyPressDecimalPoint);

                if (dgv.CurrentCell.ColumnIndex == (int)DataTypeColumns.DataType)
                {
                    control.KeyPress += new KeyPressEventHandler(OnKeyPressDataType);

                }
                if (dgv.CurrentCell.ColumnIndex == (int)DataTypeColumns.Unit)
                {
                    control.KeyPress += new KeyPressEventHandler(OnKeyPressUnit);
                }
                if (dgv.CurrentCell.ColumnIndex == (int)DataTypeColumns.DecimalPoint)
                {
                    control.KeyPress += new KeyPressEventHandler(OnKeyPressDecimalPoint);
                }
            }
        }

        /// <summary>
        /// キーイベント制御（データ種別）。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnKeyPressDataType(object sender, KeyPressEventArgs e)
        {
            // The label allows at most 15 characters. At 15 characters with some text selected,
            // the key passes because typing replaces the selection. For example, 15 characters
            // with 3 selected give 13 plus the typed one. At 15 characters with nothing selected,
            // the key is swallowed.
            int maxlength = 15;

            // Backspaceキーのみ許可
            if (e.KeyChar == '\b')  // Backspace Key
            {
                // すべて許可したいため終了。
                return;
            }

            try
            {
                // The editing control derives from TextBox, so this cast holds for every sender
                // attached in DatatypeGrid_EditingControlShowing.
                string text = ((TextBox)sender).Text;
                if (text.Length == maxlength // 文字数の上限値。
                    && ((TextBox)sender).SelectionLength > 0 // 選択中の文字があり
                    && ((TextBox)sender).SelectionLength <= maxlength // 選択中の文字の方が少なければ。
                )
                {
                    e.Handled = false;
                    return;
                }
                if (text.Length >= maxlength)
                {
                    // 文字数オーバー。
                    e.Handled = true;
                }
            }
            catch
            {
                // 例外時は無視。
            }
        }

        /// <summary>
        /// キーイベント制御（単位）。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnKeyPressUnit(object sender, KeyPressEventArgs e)
        {
            // The same rule as OnKeyPressDataType with a 10-character limit for the unit. Only
            // length is limited, so any character is accepted.
            int maxlength = 10;

            // Backspaceキーのみ許可
            if (e.KeyChar == '\b')  // Backspace Key
            {
                // すべて許可したいため終了。
                return;
            }

            try
            {
                string text = ((TextBox)sender).Text;
                if (text.Length == maxlength // 文字数の上限値。
                    && ((TextBox)sender).SelectionLength > 0 // 選択中の文字があり
                    && ((TextBox)sender).SelectionLength <= maxlength // 選択中の文字の方が少なければ。
                )
                {
                    e.Handled = false;
                    return;
                }
                if (text.Length >= maxlength)
                {
                    // 文字数オーバー。
                    e.Handled = true;
                }
            }
            catch
            {
                // 例外時は無視。
            }
        }

        /// <summary>
        /// キーイベント制御（小数点桁数）。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnKeyPressDecimalPoint(object sender, KeyPressEventArgs e)
        {
            // The decimal place count holds one digit, so it accepts only 0 through 9.
            int maxlength = 1;

            // Backspaceキーのみ許可
            if (e.KeyChar == '\b')  // Backspace Key
            {
                // すべて許可したいため終了。
                return;
            }

            try
            {
                // Non-digit keys are swallowed before the length rule, so letters, signs and '.'
                // never reach the cell. Backspace has already returned above.
                string text = ((TextBox)sender).Text;
                //数字以外は入力不可
                if (e.KeyChar < '0' || '9' < e.KeyChar)
                {
                    if (e.KeyChar != '\b')
                    {
                        e.Handled = true;
                        return;
                    }
                }
                // "3" fully selected and "5" typed gives "5", so the key is allowed. "3" with no
                // selection is at the limit, so the key is swallowed.
                if(text.Length == maxlength // 文字数の上限値。
                    && ((TextBox)sender).SelectionLength == maxlength // 全文字を選択中なら
                )
                {
                    e.Handled = false;
                    return;
                }

                if (text.Length >= maxlength)
                {
                    // 文字数オーバー。
                    e.Handled = true;
                    return;
                }
            }
            catch
            {
                // 例外時は無視。
            }
        }
        
        /// <summary>
        /// 最終行の編集開始時に空行を追加する。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DatatypeGrid_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            // Starting an edit in the blank last row appends a fresh placeholder. For example,
            // with rows 0 to 4 and row 4 blank, editing row 4 adds row 5 with view_order one
            // higher. EnableCellStyle then runs over every row so the new row gets the editable
            // style.
            int currentIndex = this.DatatypeGrid.Rows.IndexOf(this.DatatypeGrid.CurrentRow);
            if (currentIndex == this.DatatypeGrid.Rows.Count - 1)
            {
                AddRow();
                this.DatatypeGrid.DataSource = this.datatypes;
                EnableCellStyle();
            }
        }
        /// <summary>
        /// データ行削除メニュー
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DeleteMenuItem_Click(object sender, EventArgs e)
        {
            string modifyFlag = string.Empty;
            string dataTypeId = string.Empty;
            // Removing a row while looping over SelectedCells shifts later row indexes. The loop
            // stops at the first locked or in-use row, leaving the rest of the selection
            // undeleted.
            foreach (DataGridViewCell grdSelectedCell in this.DatatypeGrid.SelectedCells)
            {
                // Cells with a negative row index are skipped and are never used to index Rows.
                if (grdSelectedCell.RowIndex < 0)
                {
                    continue;
                }
                DataGridViewRow grdRow = this.DatatypeGrid.Rows[grdSelectedCell.RowIndex];
                // Selecting the placeholder row ends the whole loop, so selected cells after it
                // are not processed.
                if (grdRow.Index == this.DatatypeGrid.Rows.Count - 1)
                {
                    //最終行は削除不可
                    break;
                }

                // The flag and ID are read from the bound DataRow, using the same column positions
                // as the grid.
                DataRow currentRow = ((DataRowView)grdRow.DataBoundItem).Row;
                modifyFlag = currentRow[(int)DataTypeColumns.ModifyFlag].ToString();
                dataTypeId = currentRow[(int)DataTypeColumns.DataTypeId].ToString();

                // Finds every channel row whose data type ID equals this row's ID. A new row with
                // an empty ID matches no channel unless a channel also has an empty ID.
                DataRow[] foundChannels = channels.Select(string.Format(this.COLUMN_NAME_DATA_ID + " = '{0}'", dataTypeId));
                
                // Locked rows are checked before the in-use test, so a row that is both locked and
                // in use shows only the locked warning.
                if (modifyFlag.Equals(FLAG_OFF)) //変更可能かどうか
                {
                    MessageBox.Show(Resources.IDS_MSG_WARNNING21, Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.DatatypeGrid.CurrentCell = grdSelectedCell;
                    this.DatatypeGrid.BeginEdit(true);
                    break;
                }
                else if (foundChannels.Length > 0) //データ種別が使用されているかどうか
                {
                    MessageBox.Show(Resources.IDS_MSG_WARNNING20, Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.DatatypeGrid.CurrentCell = grdSelectedCell;
                    this.DatatypeGrid.BeginEdit(true);
                    break;
                }
                else
                {
                    // Removing the grid row takes the row out of what OK saves. The database keeps
                    // the row until the next committed save.
                    this.DatatypeGrid.Rows.RemoveAt(grdSelectedCell.RowIndex);
                }
            }
        }

        /// <summary>
        /// Loading happens on Shown rather than in the constructor. The steps must run in this
        /// order: codes become display names before binding, because the combo column built in
        /// SetStyle lists only display names.
        /// </summary>
        private void DatatypeSettingDialog_Shown(object sender, EventArgs e)
        {
            using (SQLiteConnection cnn = new SQLiteConnection("Data Source=" + XDBFileUtil.CurrentDB))
            {

                // DBオープン
                cnn.Open();
                // チャネルテーブルの設定データ種別を取得
                channels = getChannelTable(cnn);
                // データ種別テーブルをデータベースから取得
                datatypes = getDataTypeTable(cnn);
                // データベースの文字列を画面の表現に変換
                foreach (DataRow grdRow in this.datatypes.Rows)
                {
                    // Only the four known codes are replaced. Any other stored text stays as it is
                    // and is saved as "min" on the next OK.
                    switch (grdRow[COLUMN_NAME_SUMMARY].ToString())
                    {
                        case ZEKISAN:
                            grdRow[COLUMN_NAME_SUMMARY] = LIST_NAME_SUM;
                            break;
                        case HEIKIN:
                            grdRow[COLUMN_NAME_SUMMARY] = LIST_NAME_AVE;
                            break;
                        case SAIDAI:
                            grdRow[COLUMN_NAME_SUMMARY] = LIST_NAME_MAX;
                            break;
                        case SAISYOU:
                            grdRow[COLUMN_NAME_SUMMARY] = LIST_NAME_MIN;
                            break;
                        default:
                            break;
                    }
                }
                // 最終行に空行レコードを追加
                AddRow();
            }
            this.DatatypeGrid.DataSource = this.datatypes;
            // SetStyle must follow binding, because it looks up the automatically created columns
            // by name. EnableCellStyle must follow SetStyle, because it casts Energy cells to
            // DataGridViewCheckBoxCell, which exist only after the column is swapped.
            SetStyle();
            EnableCellStyle();
        }

        /// <summary>
        /// Undoes the defaults from SetStyle on rows whose modify flag is "1": the label turns
        /// black and the energy checkbox becomes editable. Rows with "0" keep the silver, flat,
        /// read-only look. The method runs over all rows each time, so calling it again is
        /// harmless.
        /// </summary>
        private void EnableCellStyle()
        {
            for (int i = 0; i < DatatypeGrid.Rows.Count; i++)
            {
                if (this.DatatypeGrid[(int)DataTypeColumns.ModifyFlag, i].Value.ToString() == FLAG_ON)//変更可能かどうか見て
                {
                    //変更可能なら全項目を変更可能にする
                    DataGridViewCell cell = this.DatatypeGrid[(int)DataTypeColumns.DataType, i];
                    cell.Style.ForeColor = Color.Black;

                    cell = this.DatatypeGrid[(int)DataTypeColumns.Energy, i];
                    DataGridViewCheckBoxCell cbox = (DataGridViewCheckBoxCell)cell;
                    cbox.FlatStyle = FlatStyle.Standard;
                    cell.ReadOnly = false;
                }
            }
        }

        /// <summary>
        /// Returns one column named COLUMN_NAME_DATA_ID, with one row per channel. The order by
        /// clause does not affect the in-use lookup done with DataTable.Select.
        /// </summary>
        private DataTable getChannelTable(
            SQLiteConnection cnn
        )
        {
            using (SQLiteCommand cmd = cnn.CreateCommand())
            {
                //DB格納用
                DataTable channelTable = new DataTable();

                //チャネルテーブルからデータ種別IDを抽出
                string sql =
@"
select
    data_type_id as '{0}'
from
    T_Channel
order by epc_place_id asc, place_id asc
";

                cmd.CommandText = sql;
                // Only the alias comes from string.Format. The inserted column name has no quote,
                // so the alias literal stays intact.
                cmd.CommandText = string.Format(sql, COLUMN_NAME_DATA_ID);
                cmd.Prepare();

                //SQL実行
                SQLiteDataAdapter adapter = new SQLiteDataAdapter(cmd);
                adapter.Fill(channelTable);

                return channelTable;
            }
        }
        /// <summary>
        /// Columns are created up front with types, so Fill maps each alias onto a typed column.
        /// Decimal point and view order become int, and the two flags become bool.
        /// </summary>
        private DataTable getDataTypeTable(
            SQLiteConnection cnn
        )
        {
            using (SQLiteCommand cmd = cnn.CreateCommand())
            {
                //DB格納用
                DataTable datatypeTable = new DataTable();
                datatypeTable.Columns.Add(COLUMN_NAME_DATA_TYPE, typeof(string));
                datatypeTable.Columns.Add(COLUMN_NAME_UNIT, typeof(string));
                datatypeTable.Columns.Add(COLUMN_NAME_DECIMAL_POINT, typeof(int));
                datatypeTable.Columns.Add(COLUMN_NAME_LOGARITHMIC, typeof(bool));
                datatypeTable.Columns.Add(COLUMN_NAME_ENERGY, typeof(bool));
                datatypeTable.Columns.Add(COLUMN_NAME_SUMMARY, typeof(string));
                datatypeTable.Columns.Add(COLUMN_NAME_DATA_ID, typeof(string));
                datatypeTable.Columns.Add(COLUMN_NAME_MODIFY_FLAG, typeof(string));
                // The column order here defines the DataTypeColumns indexes and must stay in step
                // with the enum.
                datatypeTable.Columns.Add(COLUMN_NAME_VIEW_ORDER, typeof(int));

                //T_Datatypeテーブルの内容を取得
                string sql =
@"
select
    data_type_label  as '{0}'
,   unit             as '{1}'
,   decimal_point    as '{2}'
,   case
        when logarithmic_flag = '1' then 1
        else 0
    end as '{3}'
,   case
        when energy_flag = '1' then 1
        else 0
    end as '{4}'
,   channel_column   as '{5}'
,   data_type_id     as '{6}'
,   modify_flag      as '{7}'
,   view_order       as '{8}'
from T_Datatype
order by view_order
";

                cmd.CommandText = sql;
                cmd.CommandText = string.Format(sql,
                    this.COLUMN_NAME_DATA_TYPE,
                    this.COLUMN_NAME_UNIT,
                    this.COLUMN_NAME_DECIMAL_POINT,
                    this.COLUMN_NAME_LOGARITHMIC,
                    this.COLUMN_NAME_ENERGY,
                    this.COLUMN_NAME_SUMMARY,
                    this.COLUMN_NAME_DATA_ID,
                    this.COLUMN_NAME_MODIFY_FLAG,
                    this.COLUMN_NAME_VIEW_ORDER);
                

                //SQL実行
                SQLiteDataAdapter da = new SQLiteDataAdapter(cmd);
                // The row for a channel_column code is filled as it is stored. Shown converts it
                // to a display name afterwards.
                da.Fill(datatypeTable);

                return datatypeTable;
            }
        }


        /// <summary>
        /// Swaps three automatically created text columns for checkbox and combo box columns by
        /// inserting the new column at the old index and then removing the old one. This keeps the
        /// DataTypeColumns indexes valid.
        /// </summary>
        private void SetStyle()
        {
            //対数表示
            DataGridViewCheckBoxColumn chkLog = new DataGridViewCheckBoxColumn();
            chkLog.DataPropertyName = COLUMN_NAME_LOGARITHMIC;
            DatatypeGrid.Columns.Insert(DatatypeGrid.Columns[COLUMN_NAME_LOGARITHMIC].Index, chkLog);
            DatatypeGrid.Columns.Remove(COLUMN_NAME_LOGARITHMIC);
            // The name is set only after the old column is removed, so Columns[name] lookups find
            // a single column.
            chkLog.Name = COLUMN_NAME_LOGARITHMIC;

            //実効値
            DataGridViewCheckBoxColumn chkReal = new DataGridViewCheckBoxColumn();
            chkReal.DataPropertyName = COLUMN_NAME_ENERGY;
            DatatypeGrid.Columns.Insert(DatatypeGrid.Columns[COLUMN_NAME_ENERGY].Index, chkReal);
            DatatypeGrid.Columns.Remove(COLUMN_NAME_ENERGY);
            chkReal.Name = COLUMN_NAME_ENERGY;
            chkReal.FlatStyle = FlatStyle.Flat;

            //集計順
            DataGridViewComboBoxColumn cmb = new DataGridViewComboBoxColumn();
            // The items are display names, not stored codes, so the bound summary values must
            // already be converted when the grid binds.
            cmb.Items.Add(LIST_NAME_SUM);
            cmb.Items.Add(LIST_NAME_AVE);
            cmb.Items.Add(LIST_NAME_MAX);
            cmb.Items.Add(LIST_NAME_MIN);
            cmb.DataPropertyName = COLUMN_NAME_SUMMARY;
            DatatypeGrid.Columns.Insert(DatatypeGrid.Columns[COLUMN_NAME_SUMMARY].Index, cmb);
            DatatypeGrid.Columns.Remove(COLUMN_NAME_SUMMARY);
            cmb.Name = COLUMN_NAME_SUMMARY;


            //Cellのスタイルを作成
            DataGridViewCellStyle style = new DataGridViewCellStyle();
            style.ForeColor = Color.Silver;

            //Gridの選択方法をCellに変更
            this.DatatypeGrid.SelectionMode = DataGridViewSelectionMode.CellSelect;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.DataType].DefaultCellStyle = style;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.DataType].Width = 100;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.DataType].SortMode = DataGridViewColumnSortMode.NotSortable;
            
            //既存データ変更可能か否か
            string modify_Flg = string.Empty;
            // Locked rows (modify flag "0") get a read-only label cell. Unit, decimal places, log
            // flag and summary stay editable for them.
            foreach (DataGridViewRow grdRow in this.DatatypeGrid.Rows)
            {
                modify_Flg = grdRow.Cells[(int)DataTypeColumns.ModifyFlag].Value.ToString();
                if(modify_Flg.Equals(FLAG_OFF))//変更不可項目の変更不可する
                {
                    grdRow.Cells[(int)DataTypeColumns.DataType].ReadOnly = true;
                }
            }
           

            this.DatatypeGrid.Columns[(int)DataTypeColumns.Unit].Width = 70;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.Unit].SortMode = DataGridViewColumnSortMode.NotSortable;

            this.DatatypeGrid.Columns[(int)DataTypeColumns.DecimalPoint].Width = 80;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.DecimalPoint].SortMode = DataGridViewColumnSortMode.NotSortable;

            this.DatatypeGrid.Columns[(int)DataTypeColumns.Logarithmic].Width = 80;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.Logarithmic].SortMode = DataGridViewColumnSortMode.NotSortable;

            this.DatatypeGrid.Columns[(int)DataTypeColumns.Energy].DefaultCellStyle.ForeColor = Color.Silver;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.Energy].DefaultCellStyle.SelectionForeColor = Color.White;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.Energy].Width = 100;
            // The whole energy column starts read-only and silver. EnableCellStyle later
            // re-enables it per row for rows with modify flag "1".
            this.DatatypeGrid.Columns[(int)DataTypeColumns.Energy].ReadOnly = true;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.Energy].SortMode = DataGridViewColumnSortMode.NotSortable;

            this.DatatypeGrid.Columns[(int)DataTypeColumns.Summary].Width = 80;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.Summary].SortMode = DataGridViewColumnSortMode.NotSortable;

            this.DatatypeGrid.Columns[(int)DataTypeColumns.DataTypeId].Width = 110;
            // Hidden columns still carry the ID, modify flag and view order that the save loop and
            // the insert read.
            this.DatatypeGrid.Columns[(int)DataTypeColumns.DataTypeId].Visible = false;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.ModifyFlag].Width = 110;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.ModifyFlag].Visible = false;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.ViewOrder].Width = 80;
            this.DatatypeGrid.Columns[(int)DataTypeColumns.ViewOrder].Visible = false;

            this.DatatypeGrid.AllowUserToResizeRows = false;
            this.DatatypeGrid.ClearSelection();
        }

        /// <summary>
        /// 行追加処理。
        /// </summary>
        private void AddRow()
        {
            // The new view_order is one more than the last row's. With a sorted load that row is
            // the largest. If the table has no rows, the index becomes -1 and this throws.
            DataRow lastRow = this.datatypes.Rows[this.datatypes.Rows.Count-1];

            string viewOrder = lastRow[(int)DataTypeColumns.ViewOrder].ToString();
            int maxviewOrder = System.Convert.ToInt32(viewOrder);
            maxviewOrder++;

            // The new row has an empty label and unit, 0 decimal places, both flags false, the
            // average display name, an empty ID so OK assigns a GUID, and a modify flag of 1 so it
            // is editable and deletable.
            this.datatypes.Rows.Add(new object[] { string.Empty, string.Empty, 0, false, false, LIST_NAME_AVE , string.Empty, 1, maxviewOrder });
        }

        /// <summary>
        /// 小数点桁数データ種別未入力チェック。
        /// </summary>
        /// <param name="text"></param>
        /// <returns></returns>
        private bool ValidateTextControl(string text)
        {
            // Only an exact empty string fails. Text made only of spaces passes this check.
            if (text.Equals(string.Empty))
            {
                MessageBox.Show(Resources.IDS_MSG_WARNNING19, Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }

            return true;
        }

        /// <summary>
        /// データ種別テーブル削除処理。
        /// </summary>
        /// <param name="cnn"></param>
        private void deleteDataTypeTable(
            SQLiteConnection cnn
        )
        {
            // Removes every T_Datatype row, with no condition. OkButton_Click calls this inside
            // its open transaction and then inserts each remaining grid row.
            using (SQLiteCommand cmd = cnn.CreateCommand())
            {
                //データ種別を削除
                string sql =
@"
delete from T_Datatype
";

                cmd.CommandText = sql;
                cmd.Prepare();
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// データ種別テーブル登録処理。
        /// </summary>
        /// <param name="cnn"></param>
        /// <param name="grdRow"></param>
        /// <param name="energyFlg">"1":実効値,"0":実効値ではない</param>
        /// <param name="logarthmicFlg">"1":対数表示,"0":対数表示ではない</param>
        private void insertDataTypeTable(
            SQLiteConnection cnn,
            DataGridViewRow grdRow,
            string energyFlg,
            string logarthmicFlg
        )
        {
            // One command is built and prepared per grid row. Values come from the row's cells
            // after OkButton_Click has written the GUID and the summary code into them.
            using (SQLiteCommand cmd = cnn.CreateCommand())
            {
                //データ種別を登録
                string sql =
@"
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

                cmd.Parameters["@data_type_id"].Value = grdRow.Cells[(int)DataTypeColumns.DataTypeId].Value.ToString();
                cmd.Parameters["@data_type_label"].Value = grdRow.Cells[(int)DataTypeColumns.DataType].Value.ToString();
                cmd.Parameters["@modify_flag"].Value = grdRow.Cells[(int)DataTypeColumns.ModifyFlag].Value.ToString();
                cmd.Parameters["@energy_flag"].Value = energyFlg;
                // The summary cell holds a stored code at this point, because the save loop
                // overwrote it just before this call.
                cmd.Parameters["@channel_column"].Value = grdRow.Cells[(int)DataTypeColumns.Summary].Value.ToString();
                // View order and decimal point are passed as raw cell values. The other columns
                // are passed as strings.
                cmd.Parameters["@view_order"].Value = grdRow.Cells[(int)DataTypeColumns.ViewOrder].Value;
                cmd.Parameters["@unit"].Value = grdRow.Cells[(int)DataTypeColumns.Unit].Value.ToString();
                cmd.Parameters["@logarithmic_flag"].Value = logarthmicFlg;
                cmd.Parameters["@decimal_point"].Value = grdRow.Cells[(int)DataTypeColumns.DecimalPoint].Value;
                cmd.Prepare();
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// リソースファイルを変更する。
        /// </summary>
        private void ResourceSetting()
        {
            // Replaces the Japanese texts set in the designer with resource strings. It runs once
            // from the constructor.
            this.Text = Resources.IDS_FRM_DATATYPE_LBL;
            this.DatatypeTitleLabel.Text = Resources.IDS_FRM_SETTING_DATATYPE2_LBL;
            this.OkButton.Text = Resources.IDS_BTN_OK;
            this.CloseButton.Text = Resources.IDS_BTN_CANCEL;
            this.DeleteMenuItem.Text = Resources.IDS_FRM_DATATYPE_DELETE_LBL;
        }
    }
}
