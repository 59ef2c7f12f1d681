/*
 * Shows the rows of the T_Channel table in a grid and lets the user change each row's data type,
 * picked from a combo box listing T_Datatype, and its exchange rate, then writes the changes back
 * to the same SQLite database. On Shown both tables are read from XDBFileUtil.CurrentDB, the grid
 * is bound to the channel table, and the plain data type column is replaced by a combo column.
 * From then on, columns are addressed by fixed index 0 to 8 in ChannelColumns order, so the SELECT
 * column order, the grid column order and every Cells[n] index must stay in step. CellEndEdit
 * copies a combo choice into the hidden data_type_id column, and key presses in text editors are
 * filtered to numeric input. OK checks every row, rewrites each row's user label from its data
 * type, and updates all rows in one transaction; Cancel closes without touching the database.
 */
namespace EnergyViewer.Forms
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Data.SQLite;
    using System.Drawing;
    using System.Windows.Forms;
    using EnergyViewer.Common;
    using EnergyViewer.Properties;
    using MyFileIO;

    /// <summary>
    /// チャンネル設定画面クラス
    /// </summary>
    public partial class ChannelSettingDialog : Form
    {
        /// <summary>
        /// チャンネル情報用データテーブルのカラム
        /// </summary>
        private enum ChannelColumns
        {
            /// <summary>
            /// EPC機器ID
            /// </summary>
            Kiki = 0,

            /// <summary>
            /// 測定場所ID
            /// </summary>
            Place = 1,

            /// <summary>
            /// 対象ID
            /// </summary>
            TargetId = 2,

            /// <summary>
            /// 対象
            /// </summary>
            Target = 3,

            /// <summary>
            /// 測定対象ラベル
            /// </summary>
            UserLabel = 4,

            /// <summary>
            /// データ種別
            /// </summary>
            Label = 5,

            /// <summary>
            /// 係数
            /// </summary>
            Rate = 6,

            /// <summary>
            /// 集計タイプ
            /// </summary>
            SummaryType = 7,

            /// <summary>
            /// データ種別ID
            /// </summary>
            DataTypeId = 8,
        }

        /// <summary>
        /// データ種別マスタのカラム
        /// </summary>
        private enum DatatypeColumns
        {
            /// <summary>
            /// データ種別ID
            /// </summary>
            DataTypeId = 0,

            /// <summary>
            /// データ種別
            /// </summary>
            DataTypeLabel = 1,

            /// <summary>
            /// 変更可能フラグ
            /// </summary>
            ModifyFlg = 2,
        }

        /// <summary>
        /// on/off フラグ：ON
        /// </summary>
        private const string FLAG_ON = "1";

        /// <summary>
        /// "EPC機器ID" カラム名
        /// </summary>
        private string COLUMN_NAME_ECP_ID = Resources.IDS_FRM_CHANNELSETTING_GRID_COL_KIKI;

        /// <summary>
        /// "測定場所ID" カラム名
        /// </summary>
        private string COLUMN_NAME_PLACE_ID = Resources.IDS_FRM_CHANNELSETTING_GRID_COL_PLACE;

        /// <summary>
        /// "測定対象" カラム名
        /// </summary>
        private string COLUMN_NAME_CHANNEL_NAME = Resources.IDS_FRM_CHANNELSETTING_GRID_COL_TARGET;

        /// <summary>
        /// "測定対象ラベル" カラム名
        /// </summary>
        private string COLUMN_NAME_USER_LABEL = "測定対象ラベル";

        /// <summary>
        /// "データ種別" カラム名
        /// </summary>
        private string COLUMN_NAME_LABEL = Resources.IDS_FRM_CHANNELSETTING_GRID_COL_LABEL;

        /// <summary>
        /// "計数" カラム名
        /// </summary>
        private string COLUMN_NAME_RATE = Resources.IDS_FRM_CHANNELSETTING_GRID_COL_RATE;

        /// <summary>
        /// "計数" カラム名
        /// </summary>
        private string COLUMN_NAME_KEISUU = Resources.IDS_FRM_CHANNELSETTING_GRID_COL_RATE;

        /// <summary>
        /// "対象ID" カラム名
        /// </summary>
        private string COLUMN_NAME_CHANNEL_TYPE = "対象ＩＤ";

        /// <summary>
        /// "集計タイプ" カラム名
        /// </summary>
        private string COLUMN_NAME_SUMMARY_TYPE = "集計タイプ";

        /// <summary>
        /// "データ種別" カラム名
        /// </summary>
        private string COLUMN_NAME_DATA_TYPE = Resources.IDS_FRM_DATATYPESETTING_GRID_COL_DATATYPE;

        /// <summary>
        /// "データ種別ID" カラム名
        /// </summary>
        private string COLUMN_DATA_ID = "データ種別ID";

        /// <summary>
        /// "変更可能フラグ" カラム名
        /// </summary>
        private string COLUMN_MODIFY_FLAG = "変更可能フラグ";

        /// <summary>
        /// チャンネル情報用データテーブル
        /// </summary>
        private DataTable channels = new DataTable();

        /// <summary>
        /// データ種別マスタテーブル
        /// </summary>
        private DataTable datatypes = new DataTable();

        #region コンストラクタ

        /// <summary>
        /// チャンネル設定画面クラスのコンストラクタ
        /// </summary>
        public ChannelSettingDialog()
        {
            // InitializeComponent must run first, because ResourceSetting writes to the label and
            // buttons it creates and replaces the designer's literal texts with resource strings.
            InitializeComponent();

            // リソースファイルのメッセージで画面テキスト初期化
            this.ResourceSetting();
        }

        #endregion

        #region イベントメソッド

        /// <summary>
        /// OKボタンクリック
        /// </summary>
        /// <param name="sender">イベント発生元オブジェクト</param>
        /// <param name="e">イベント情報データ</param>
        private void OkButton_Click(object sender, EventArgs e)
        {
            // Work variables reused on each loop pass: dataTypeId1 holds the id chosen in the
            // combo, and dataTypeId2 holds the id that XDBFileUtil reports for the row's
            // channel_type.
            string dataTypeId1 = string.Empty;
            string dataTypeId2 = string.Empty;
            string target = string.Empty;

            // Confirmation comes first; answering No leaves both the grid and the database
            // unchanged.
            DialogResult re = MessageBox.Show(Resources.IDS_MSG_WARNNING24, Resources.IDS_MSG_TITLE_APP, MessageBoxButtons.YesNo);

            if (re == DialogResult.No)
            {
                return;
            }

            DataTable kTable = (DataTable)this.ChannelGrid.DataSource;
            // Maps each data_type_id seen so far to the summary_type of the first row that had it,
            // so all rows that share a data type must also share one summary type.
            Dictionary<string, string> kDataType = new Dictionary<string, string>();
            string summaryType;
            string targetId;
            DataRow typeInfo;
            DataRow[] drs;
            foreach (DataGridViewRow row in this.ChannelGrid.Rows)
            {
                // Cells[8] is the hidden data_type_id column, which CellEndEdit keeps in step with
                // the combo; Cells[7] is the hidden summary_type column.
                targetId = row.Cells[8].Value.ToString();
                summaryType = row.Cells[7].Value.ToString();
                if (kDataType.ContainsKey(targetId))
                {
                    // Example: row A has data type 3 with summary type 1, and row B has data type
                    // 3 with summary type 2; on reaching B the warning is shown, B's combo is
                    // opened for editing and nothing is saved. Rows before B already had cells 4
                    // and 5 rewritten below, but the database is untouched.
                    if (kDataType[targetId] != summaryType)
                    {
                        MessageBox.Show(Resources.IDS_MSG_WARNNING22, Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        this.ChannelGrid.CurrentCell = row.Cells[5];
                        this.ChannelGrid.BeginEdit(true);
                        return;
                    }
                }
                else
                {
                    kDataType.Add(targetId, summaryType);
                }
                // The rate in Cells[6] must be non-empty and must parse as a double;
                // ValidateNumberControl shows its own message, and this row's rate cell is then
                // opened for editing before the handler returns without saving.
                if (!this.ValidateNumberControl(row.Cells[6].Value.ToString()))
                {
                    this.ChannelGrid.CurrentCell = row.Cells[6];
                    this.ChannelGrid.BeginEdit(true);
                    return;
                }

                ////comboboxは表示したものを見ているので、ダメ
                target = row.Cells[2].Value.ToString();
                // The returned row is read for its DATA_TYPE_ID field and its
                // Definition.CHANNEL_TYPE_LABEL field.
                typeInfo = XDBFileUtil.getDataTypeInfo(target);

                #region グリッド更新内容チェック：選択されたデータ種別に応じてラベルを反映

                // グリッド更新内容チェック：選択されたデータ種別に応じてラベルを反映
                dataTypeId1 = row.Cells[5].Value.ToString();
                dataTypeId2 = typeInfo["DATA_TYPE_ID"].ToString();
                // Both branches overwrite Cells[4], which updateChannelTable writes as
                // channel_user_label. If the chosen id equals the id tied to the channel type, the
                // label comes from typeInfo; otherwise it is the label column of the matching
                // T_Datatype row. Either way the label is derived from the data type, not kept
                // from the grid.
                if (dataTypeId1.Equals(dataTypeId2))
                {
                    row.Cells[4].Value = typeInfo[Definition.CHANNEL_TYPE_LABEL].ToString();
                    row.Cells[5].Value = typeInfo["DATA_TYPE_ID"].ToString();
                }
                else
                {
                    ////コンボボックスの値でラベルをチェックする
                    drs = this.datatypes.Select(string.Format(this.COLUMN_DATA_ID + " = '{0}'", dataTypeId1));
                    // drs[0][1] is column 1 of the datatypes table, the data type label in
                    // DatatypeColumns order; the filter compares the id as a quoted string, for
                    // example the id column equal to '3'.
                    row.Cells[4].Value = drs[0][1].ToString();
                    row.Cells[5].Value = dataTypeId1;
                }

                #endregion
            }

            ((DataTable)this.ChannelGrid.DataSource).AcceptChanges();

            // All rows are updated on one connection inside one transaction, so the UPDATEs take
            // effect together at Commit; every row is written, whether it changed or not.
            using (SQLiteConnection cnn = new SQLiteConnection("Data Source=" + XDBFileUtil.CurrentDB))
            {
                cnn.Open();
                using (SQLiteTransaction transaction = cnn.BeginTransaction())
                {
                    foreach (DataGridViewRow row in this.ChannelGrid.Rows)
                    {
                        this.updateChannelTable(cnn, row);
                    }

                    transaction.Commit();
                }
            }

            // DialogResult OK tells the caller that the confirmation was accepted and the updates
            // were committed.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// CLOSEボタンクリック
        /// </summary>
        /// <param name="sender">イベント発生元オブジェクト</param>
        /// <param name="e">イベント情報データ</param>
        private void CloseButton_Click(object sender, EventArgs e)
        {
            // Nothing is written to the database; any edits exist only in the in-memory DataTable.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// DataGridViewのセル編集終了（選択されたデータ種別IDをセット）
        /// </summary>
        /// <param name="sender">イベント発生元オブジェクト</param>
        /// <param name="e">イベント情報データ</param>
        private void ChannelGrid_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // Column 5 is the data type combo, and its Value is the selected data_type_id (its
            // ValueMember), not the displayed label.
            if (e.ColumnIndex == 5)
            {
                // Copying the value into hidden column 8 matters because updateChannelTable writes
                // column 8 as data_type_id, and the OK check groups summary types by column 8.
                DataGridViewRow row = this.ChannelGrid.Rows[e.RowIndex];

                // 表示用コンボボックスの結果を内部IDを保持しているカラムにセットする
                row.Cells[8].Value = row.Cells[5].Value.ToString();
            }
        }

        /// <summary>
        /// DataGridViewのセル編集は入力項目制限イベントを追加
        /// </summary>
        /// <param name="sender">イベント発生元オブジェクト</param>
        /// <param name="e">イベント情報データ</param>
        private void ChannelGrid_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            // Only text editors are filtered. The combo column's editor is not a
            // DataGridViewTextBoxEditingControl, so its keys pass through untouched.
            if (e.Control is DataGridViewTextBoxEditingControl)
            {
                DataGridView grid = (DataGridView)sender;
                // The grid reuses one editing control across cells, so the handler is removed
                // before it is added, which keeps it attached exactly once.
                DataGridViewTextBoxEditingControl tb = (DataGridViewTextBoxEditingControl)e.Control;

                // イベントを一度削除
                tb.KeyPress -= new KeyPressEventHandler(this.OnKeyPress);

                // イベント追加
                tb.KeyPress += new KeyPressEventHandler(this.OnKeyPress);
            }
        }

        /// <summary>
        /// グリッドへのデータバインドで型が違うと例外となるので、外だし
        /// </summary>
        /// <param name="sender">イベント発生元オブジェクト</param>
        /// <param name="e">イベント情報データ</param>
        private void ChannelGrid_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // Setting ThrowException to false stops the grid from throwing when a cell value does
            // not fit its column, for example a combo value with no matching id in the data type
            // list.
            e.ThrowException = false;
        }

        /// <summary>
        /// KeyPress時の入力規制
        /// </summary>
        /// <param name="sender">イベント発生元オブジェクト</param>
        /// <param name="e">イベント情報データ</param>
        private void OnKeyPress(object sender, KeyPressEventArgs e)
        {
            // [BackSpace]は常に許可
            if (e.KeyChar == 8)
            {
                // Key code 8 is BackSpace; returning early leaves Handled false, so BackSpace
                // always deletes.
                return;
            }

            // The designer also wires this handler to the grid's own KeyPress. In that case the
            // sender is the DataGridView, the cast to TextBox throws, and the empty catch lets the
            // key through unfiltered.
            try
            {
                // 発生元のオブジェクト.テキストに入力している文字(「.」含む）の位置
                int pos = ((TextBox)sender).Text.IndexOf(".");

                // 発生元のオブジェクト.テキスト
                string textstr = ((TextBox)sender).Text;

                // A dot is refused when the text already has one or is empty, so a value cannot
                // start with a dot. Typing '.' into "" is dropped, into "12" gives "12.", and into
                // "12.5" is dropped.
                if (e.KeyChar == '.')
                {
                    if (pos >= 0 || textstr.Length == 0)
                    {
                        // すでに入力済みの場合は、入力を廃棄する
                        e.Handled = true;
                    }
                }
                else
                {
                    // 数字か[BackSpace]以外は廃棄
                    if (e.KeyChar < '0' || e.KeyChar > '9')
                    {
                        if (e.KeyChar != 8)
                        {
                            // Any other non-digit, such as a letter or '-', is discarded here.
                            e.Handled = true;
                            return;
                        }
                    }

                    // 小数部・全体の桁数制限
                    if (pos != -1 && textstr.Substring(pos + 1).Length > 3 && e.KeyChar != 8
                        && ((TextBox)sender).SelectionLength <= 0)
                    {
                        // The fractional limit counts the digits already after the dot, whatever
                        // the caret position. "1.234" has three, so it still accepts a digit and
                        // becomes "1.2345"; after that, further digits are refused unless text is
                        // selected, because the typed key then replaces the selection.
                        e.Handled = true;
                    }
                    else if ((textstr.Replace(".", "").Length) >= 10 && ((TextBox)sender).SelectionLength <= 0)
                    {
                        // The total limit ignores the dot: "123456789" accepts a tenth digit, and
                        // "1234567890" refuses any more. A selection lifts this limit too.
                        e.Handled = true;
                    }

                    return;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// FormのShown（DataGridViewのBind）
        /// </summary>
        /// <param name="sender">イベント発生元オブジェクト</param>
        /// <param name="e">イベント情報データ</param>
        private void ChannelSettingDialog_Shown(object sender, EventArgs e)
        {
            // Both tables are read on one short-lived connection, so the grid shows the database
            // as it was when the dialog appeared.
            using (SQLiteConnection cnn = new SQLiteConnection("Data Source=" + XDBFileUtil.CurrentDB))
            {
                cnn.Open();

                this.channels = this.getChannelTable(cnn);
                this.datatypes = this.getDataTypeTable(cnn);
            }

            // Binding creates one text column per DataTable column, named by the aliases from
            // getChannelTable and ordered as ChannelColumns.
            this.ChannelGrid.DataSource = this.channels;

            //// コードオンリー：データ種別コンボボックス
            DataGridViewComboBoxColumn comboCol = new DataGridViewComboBoxColumn();

            // The combo lists T_Datatype rows in view_order, stores data_type_id as its value and
            // shows the label; DataPropertyName binds it to the Label column, which the SELECT
            // fills with an empty string.
            comboCol.DataSource = this.datatypes;
            comboCol.ValueMember = this.COLUMN_DATA_ID;
            comboCol.DisplayMember = this.COLUMN_NAME_DATA_TYPE;

            comboCol.DataPropertyName = COLUMN_NAME_LABEL;

            // The combo is inserted at the Label column's position, and the bound text column is
            // then removed by name. The combo is named only afterwards, so Remove can match only
            // the original column, and later lookups by COLUMN_NAME_LABEL find the combo.
            this.ChannelGrid.Columns.Insert(this.ChannelGrid.Columns[this.COLUMN_NAME_LABEL].Index, comboCol);
            this.ChannelGrid.Columns.Remove(this.COLUMN_NAME_LABEL);
            comboCol.Name = this.COLUMN_NAME_LABEL;

            comboCol.SortMode = DataGridViewColumnSortMode.Automatic;

            // Seeds each combo with the stored data_type_id from column 8, because the bound Label
            // column arrives empty; this also writes the id into the DataTable's Label column.
            foreach (DataGridViewRow row in this.ChannelGrid.Rows)
            {
                //データタイプコンボボックスの初期設定（内部ID&title）
                row.Cells[5].Value = row.Cells[8].Value.ToString();
            }

            // Replaces the designer's FullRowSelect with per-cell selection.
            this.ChannelGrid.SelectionMode = DataGridViewSelectionMode.CellSelect;

            // Transparent selection colours on the read-only columns 0, 1 and 3 keep a selected
            // cell from being highlighted.
            DataGridViewCellStyle style = new DataGridViewCellStyle();
            style.SelectionBackColor = Color.Transparent;
            style.SelectionForeColor = Color.Transparent;

            //// コードオンリー：チャンネル情報
            this.ChannelGrid.Columns[0].DefaultCellStyle = style;
            this.ChannelGrid.Columns[0].Width = 100;
            this.ChannelGrid.Columns[0].ReadOnly = true;
            this.ChannelGrid.Columns[1].DefaultCellStyle = style;
            this.ChannelGrid.Columns[1].Width = 90;
            this.ChannelGrid.Columns[1].ReadOnly = true;

            // 対象ID(表示しない)
            this.ChannelGrid.Columns[2].Visible = false;

            this.ChannelGrid.Columns[3].DefaultCellStyle = style;
            this.ChannelGrid.Columns[3].Width = 110;
            this.ChannelGrid.Columns[3].ReadOnly = true;

            // 変更前データ種別（表示しない）
            this.ChannelGrid.Columns[4].Visible = false;

            // Only columns 5 (the data type combo) and 6 (the rate) stay visible and editable.
            // Columns 2, 4, 7 and 8 are hidden, but the OK handler and updateChannelTable still
            // read them.
            this.ChannelGrid.Columns[5].Width = 110;
            this.ChannelGrid.Columns[6].Width = 80;

            this.ChannelGrid.Columns[8].Visible = false;
            this.ChannelGrid.Columns[7].Visible = false;
            this.ChannelGrid.AllowUserToResizeRows = false;

            // Clears the selection that binding leaves behind, so no cell starts highlighted.
            this.ChannelGrid.ClearSelection();
        }

        #endregion

        #region privateメソッド

        /// <summary>
        /// チャンネル情報
        /// </summary>
        /// <param name="cnn">データベースコネクション情報</param>
        /// <returns>チャンネル情報用DataTable</returns>
        private DataTable getChannelTable(SQLiteConnection cnn)
        {
            using (SQLiteCommand command = cnn.CreateCommand())
            {
                DataTable tbl = new DataTable();
                // The aliases come from the name fields, so the DataTable column names, the grid
                // column names and the combo binding all depend on these strings. The empty ''
                // column becomes the combo's bound column, and rows are ordered by epc_place_id,
                // then place_id.
                const string SQL = @"
select
    epc_place_id as '{0}'
,   place_id as '{1}'
,   channel_type as '{2}'
,   channel_label as '{3}'
,   channel_user_label as '{4}'
,   '' as '{5}'
,   exchange_rate as '{6}'
,   summary_type as '{7}'
,   data_type_id as '{8}'
from
    T_Channel
order by epc_place_id asc, place_id asc
";

                command.CommandText = SQL;
                // This Format result replaces the first assignment. Each {n} sits inside single
                // quotes, which SQLite accepts as a column alias.
                command.CommandText = String.Format(
                    SQL, new object[] {
                        this.COLUMN_NAME_ECP_ID
                        , this.COLUMN_NAME_PLACE_ID
                        , this.COLUMN_NAME_CHANNEL_TYPE
                        , this.COLUMN_NAME_CHANNEL_NAME
                        , this.COLUMN_NAME_USER_LABEL
                        , this.COLUMN_NAME_LABEL
                        , this.COLUMN_NAME_KEISUU
                        , this.COLUMN_NAME_SUMMARY_TYPE
                        , this.COLUMN_DATA_ID
                    }
                );

                command.Prepare();

                SQLiteDataAdapter adapter = new SQLiteDataAdapter(command);
                adapter.Fill(tbl);
                return tbl;
            }
        }

        /// <summary>
        /// ユーザーデータ種別マスタ情報取得
        /// </summary>
        /// <param name="cnn">データベースコネクション情報</param>
        /// <returns>データ種別マスタ情報用DataTable</returns>
        private DataTable getDataTypeTable(SQLiteConnection cnn)
        {
            using (SQLiteCommand command = cnn.CreateCommand())
            {
                DataTable table = new DataTable();
                // view_order sets the order in which data types appear in the combo. The select
                // lists columns in DatatypeColumns order, and OkButton_Click relies on that order
                // when it reads the label as column 1.
                const string SQL = @"
select
    data_type_id     as '{0}'
,   data_type_label  as '{1}'
,   modify_flag      as '{2}'
from T_Datatype
order by view_order
";

                command.CommandText = SQL;
                command.CommandText = String.Format(SQL, this.COLUMN_DATA_ID, this.COLUMN_NAME_DATA_TYPE, this.COLUMN_MODIFY_FLAG);

                command.Prepare();

                SQLiteDataAdapter adapter = new SQLiteDataAdapter(command);
                adapter.Fill(table);
                return table;
            }
        }

        /// <summary>
        /// データ更新
        /// </summary>
        /// <param name="cnn">データベースコネクション情報</param>
        /// <param name="grdRow">更新対象のグリッド行</param>
        private void updateChannelTable(SQLiteConnection cnn, DataGridViewRow grdRow)
        {
            using (SQLiteCommand command = cnn.CreateCommand())
            {
                // Only the user label, the data type id and the rate are written. The row is
                // matched on epc_place_id, place_id and channel_type, which come from read-only or
                // hidden cells and so keep their loaded values.
                const string SQL = @"
update T_Channel
set
    channel_user_label=@channel_user_label
,   data_type_id = @data_type_id
,   exchange_rate=@exchange_rate
where
    epc_place_id=@epc_place_id
and
    place_id=@place_id
and
    channel_type=@channel_type
";

                command.CommandText = SQL;
                command.Parameters.Add("@channel_user_label", DbType.String);
                command.Parameters.Add("@data_type_id", DbType.String);
                command.Parameters.Add("@exchange_rate", DbType.Double);
                command.Parameters.Add("@epc_place_id", DbType.String);
                command.Parameters.Add("@place_id", DbType.String);
                command.Parameters.Add("@channel_type", DbType.String);

                command.Parameters["@channel_user_label"].Value = grdRow.Cells[4].Value;
                // data_type_id comes from hidden Cells[8], which CellEndEdit sets, not from the
                // combo cell itself.
                command.Parameters["@data_type_id"].Value = grdRow.Cells[8].Value;
                // The rate has already passed ValidateNumberControl in OkButton_Click before any
                // row is written.
                command.Parameters["@exchange_rate"].Value = grdRow.Cells[6].Value;
                command.Parameters["@epc_place_id"].Value = grdRow.Cells[0].Value;
                command.Parameters["@place_id"].Value = grdRow.Cells[1].Value;
                command.Parameters["@channel_type"].Value = grdRow.Cells[2].Value;

                command.Prepare();

                command.ExecuteNonQuery();
            }
        }

        /// <summary>
        ///  Validateコントロール入力チェック処理
        ///  →グリッドの有効数字チェックで代用していたが、コンボボックスを改変するのでチェック...
        /// </summary>
        /// <param name="text">計数</param>
        /// <returns>true:エラーなし/false:エラー</returns>
        private bool ValidateNumberControl(string text)
        {
            // A DBNull rate reaches this check as an empty string, because the caller uses
            // ToString and DBNull.ToString returns an empty string.
            if (text.Equals(String.Empty))
            {
                MessageBox.Show(Resources.IDS_MSG_WARNNING13, Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            double wDouble;
            // Double.TryParse uses the current culture: under a culture with '.' as the decimal
            // separator, "12.5" passes and "1.2.3" fails. The parsed value is discarded, since
            // only the check matters.
            if (!Double.TryParse(text, out wDouble))
            {
                MessageBox.Show(Resources.IDS_MSG_WARNNING11, Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            return true;
        }

        /// <summary>
        /// リソースファイルのメッセージで画面テキスト初期化
        /// </summary>
        private void ResourceSetting()
        {
            // チャンネル設定画面.テキスト
            this.Text = Resources.IDS_FRM_CHANNELSETTING_LBL;
            // チャンネル設定：
            this.ChannelTitleLabel.Text = Resources.IDS_FRM_CHANNELSETTING_TITLE_LBL;
            // OK
            this.OkButton.Text = Resources.IDS_BTN_OK;
            // キャンセル
            this.CloseButton.Text = Resources.IDS_BTN_CANCEL;
        }

        #endregion
    }
}
