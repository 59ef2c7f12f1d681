/*
 * Edits the price conversion rate, its unit text and the CO2 conversion rate held in
 * Settings.Default, and opens the data type, channel and CSV sub-dialogs. It also imports data
 * type and channel tables from another database file. The constructor loads the saved values into
 * the text boxes, and OK validates, parses and saves them. _isChannelUpdate is set when a data
 * type or channel sub-dialog returns OK or an import finishes, and from then on every close
 * reports DialogResult.OK. The caller can therefore read IsChannelUpdate after ShowDialog.
 */
using System;
using System.Data;
using System.Data.SQLite;
using System.Windows.Forms;

using EnergyViewer.Common;
using EnergyViewer.Properties;

namespace EnergyViewer.Forms
{
    /// <summary>
    /// 設定画面
    /// </summary>
    public partial class SettingDialog : Form
    {
        /// <summary>
        /// 貼り付け
        /// </summary>
        private const int WM_PASTE = 0x0302;

        /// <summary>
        /// チャネル系設定の変更の有無
        /// </summary>
        private bool _isChannelUpdate;

        /// <summary>
        /// チャネル系設定の変更の有無
        /// </summary>
        public bool IsChannelUpdate
        {
            // Stays false until DataTypeButton_Click or ChannelButton_Click gets OK from its
            // sub-dialog, or btnImportSettings_Click completes; nothing resets it to false.
            get
            {
                return _isChannelUpdate;
            }
        }

        /// <summary>
        /// WndProc
        /// </summary>
        /// <param name="m"></param>
        protected override void WndProc(ref Message m)
        {
            // A WM_PASTE message sent to the form itself is dropped here and never reaches base
            // processing; every other message passes through unchanged.
            if (m.Msg == WM_PASTE)
            {
                return;
            }
            base.WndProc(ref m);
        }

        /// <summary>
        /// 設定画面
        /// </summary>
        /// <param name="EnableChannelSetting"></param>
        public SettingDialog(bool EnableChannelSetting)
        {
            InitializeComponent();

            // Must run before the next lines: it fills the unit box with the resource default,
            // which the saved PriceTanni value then replaces.
            ResourceSetting();

            PriceRateTextBox.Text = Settings.Default.PriceRate.ToString();
            PriceRateTaniTextBox.Text = Settings.Default.PriceTanni.ToString();
            CO2RateTextBox.Text = Settings.Default.CO2Rate.ToString();

            // With false, the three channel-related buttons are disabled, but the CSV button stays
            // usable.
            DataTypeButton.Enabled = EnableChannelSetting;
            ChannelButton.Enabled = EnableChannelSetting;
            ImportSettingsButton.Enabled = EnableChannelSetting;
        }

        /// <summary>
        /// OKボタン押下処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OkButton_Click(object sender, EventArgs e)
        {
            // Price is checked before CO2; the first box that fails gets focus, and nothing is
            // saved.
            if (!ValidateNumberControl(PriceRateTextBox))
                return;
            if (!ValidateNumberControl(CO2RateTextBox))
                return;

            double nPriceWork = 0;
            // Both boxes have already passed decimal validation, so the fallback to 0 only applies
            // if double parsing fails where decimal parsing did not; for example, "12.5" is saved
            // as 12.5.
            if (!double.TryParse(PriceRateTextBox.Text.Trim(), out nPriceWork))
                nPriceWork = 0;

            Settings.Default.PriceRate = nPriceWork;
            // The unit text is saved exactly as typed, with no trimming or check, and may be
            // empty.
            Settings.Default.PriceTanni = PriceRateTaniTextBox.Text;

            double nCO2Work = 0;
            if (!double.TryParse(CO2RateTextBox.Text.Trim(), out nCO2Work))
                nCO2Work = 0;

            Settings.Default.CO2Rate = nCO2Work;

            // Persists all three values, then reloads so the in-memory settings match what was
            // stored.
            Settings.Default.Save();
            Settings.Default.Reload();

            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// 数値入力値の判定
        /// </summary>
        /// <param name="tx"></param>
        /// <returns></returns>
        private bool ValidateNumberControl(TextBox tx)
        {
            //空白時
            if (tx.Text.Trim() == string.Empty)
            {
                // An empty or whitespace-only entry gets its own warning, separate from the
                // non-numeric one below.
                MessageBox.Show(
                    Resources.IDS_MSG_WARNNING12, Resources.IDS_MSG_TITLE_WARNING,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                tx.Focus();
                return false;
            }

            decimal nWork;
            // Parsing uses decimal with the current culture, so text not accepted as a decimal
            // number (for example with an exponent) is rejected here.
            if (!decimal.TryParse(tx.Text.Trim(), out nWork))
            {
                MessageBox.Show(
                    Resources.IDS_MSG_WARNNING11, Resources.IDS_MSG_TITLE_WARNING,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                tx.Focus();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Closeボタン押下
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CloseButton_Click(object sender, EventArgs e)
        {
            // Cancel discards the rate edits, but still returns OK when channel settings changed,
            // so the caller still learns of those changes.
            if (_isChannelUpdate)
            {
                DialogResult = DialogResult.OK;
            }
            else
            {
                DialogResult = DialogResult.Cancel;
            }

            Close();
        }

        /// <summary>
        /// テキスト入力の際の制限もつける
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void OnKeyPress(object sender, KeyPressEventArgs e)
        {

            // The period position is used twice: to allow only one period, and to limit the
            // fraction. Once more than three digits follow the period, further digits are refused
            // unless text is selected. For example, "1.234" still accepts one digit, giving
            // "1.2345", after which digits are blocked. The count looks at the whole text, not the
            // caret.
            int ndx = ((TextBox)sender).Text.IndexOf(".");
            string text = ((TextBox)sender).Text;

            //先頭ピリオド禁止
            if (e.KeyChar == '.')
            {
                // A period is refused if the text already has one or is empty; "" + '.' is
                // blocked, while "12" + '.' gives "12.".
                if (ndx >= 0 || text.Length == 0)
                    e.Handled = true;
                return;
            }


            //数字と制御文字以外は無効
            if ((e.KeyChar < '0' || '9' < e.KeyChar) && e.KeyChar != '\b')
            {
                // Anything other than 0-9 and backspace is swallowed, including other control
                // characters.
                e.Handled = true;
                return;
            }

            //少数点以下の入力数制御
            if (ndx != -1 && 3 < text.Substring(ndx + 1).Length && e.KeyChar != '\b' && 0 >= ((TextBox)sender).SelectionLength)
                e.Handled = true;
        }

        /// <summary>
        /// リソース設定
        /// </summary>
        private void ResourceSetting()
        {
            //フォームタイトル
            this.Text = Resources.IDS_FRM_SETTING_LBL;

            //料金レート設定
            PriceRateTitleLabel.Text = Resources.IDS_FRM_SETTING_PRICE1_LBL;
            // Captions here come from resources and replace the designer texts, which serve only
            // as defaults.
            PriceRateLabel.Text = Resources.IDS_FRM_SETTING_PRICE2_LBL;
            PriceRateTaniLabel.Text = Resources.IDS_FRM_SETTING_PRICE3_LBL;

            //デフォルト　円
            PriceRateTaniTextBox.Text = Resources.IDS_PRICE;

            //CO2換算率
            CO2RateTitleLabel.Text = Resources.IDS_FRM_SETTING_CO21_LBL;
            CO2RateLabel.Text = Resources.IDS_FRM_SETTING_CO22_LBL;

            //ボタンラベル
            DataTypeButton.Text = Resources.IDS_FRM_SETTING_DATATYPE1_LBL;
            // Button captions are also taken from resources, so OK and cancel follow the resource
            // language.
            ChannelButton.Text = Resources.IDS_FRM_SETTING_CHANNEL2_LBL;
            ImportSettingsButton.Text = Resources.IDS_FRM_SETTING_IMPORT1_LBL;
            CSVButton.Text = Resources.IDS_FRM_SETTING_ENCODE1_LBL;
            OkButton.Text = Resources.IDS_BTN_OK;
            CloseButton.Text = Resources.IDS_BTN_CANCEL;
        }

        /// <summary>
        /// データ種別設定ボタン押下
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DataTypeButton_Click(object sender, EventArgs e)
        {
            // The sub-dialog is disposed after closing; only an OK result marks channel settings
            // as changed.
            using (DatatypeSettingDialog form = new DatatypeSettingDialog())
            {
                if (form.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
                {
                    _isChannelUpdate = true;
                }
            }
        }

        /// <summary>
        /// チャネル設定ボタン押下
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ChannelButton_Click(object sender, EventArgs e)
        {
            using (ChannelSettingDialog form = new ChannelSettingDialog())
            {
                if (form.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
                {
                    _isChannelUpdate = true;
                }
            }
        }

        /// <summary>
        /// CSV出力設定ボタン押下
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CSVButton_Click(object sender, EventArgs e)
        {
            // The CSV dialog's result is ignored and never affects _isChannelUpdate.
            using (CsvSettingDialog form = new CsvSettingDialog())
            {
                form.ShowDialog(this);
            }
        }

        /// <summary>
        /// フォームクローズ時処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SettingDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Covers closes that bypass the buttons, such as the title bar: once the flag is set,
            // the result is forced to OK.
            if (_isChannelUpdate)
            {
                DialogResult = System.Windows.Forms.DialogResult.OK;
            }
        }

        /// <summary>
        /// DB設定を適用ボタン押下
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnImportSettings_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = Resources.IDS_XDB_FILTER;
            dlg.Multiselect = false;

            dlg.Title = Resources.IDS_XDB_SELECT_TITLE;
            // Only Cancel stops here; any other result goes on to the confirmation.
            DialogResult result = dlg.ShowDialog();
            if (DialogResult.Cancel == result)
            {
                return;
            }

            //ユーザに確認をとる
            result = MessageBox.Show(this, Resources.IDS_MSG_WARNNING29,
                                Resources.IDS_MSG_TITLE_WARNING,
                                MessageBoxButtons.OKCancel,
                                MessageBoxIcon.Warning,
                                MessageBoxDefaultButton.Button2);

            // The confirmation defaults to its second button, so pressing Enter does not start the
            // import.
            if (DialogResult.Cancel == result)
            {
                return;
            }

            string SrcPath;
            SrcPath = dlg.FileName;

            // checkDB may migrate the chosen source file in place before it is read.
            if (!checkDB(SrcPath))
            {
                return;
            }

            ////作業用コピー
            XDBFileUtil.CopyDB(XDBFileUtil.CurrentDB, XDBFileUtil.WorkDB);

            // All writes go to WorkDB, a copy of CurrentDB. The copy back to CurrentDB comes after
            // both using blocks, so an exception in between leaves CurrentDB unchanged.
            using (SQLiteConnection dstDB = new SQLiteConnection("Data Source=" + XDBFileUtil.WorkDB))
            {
                dstDB.Open();

                using (SQLiteConnection cn = new SQLiteConnection("Data Source=" + SrcPath))
                {

                    cn.Open();

                    //-----------------------------------------------
                    ////データ種別更新
                    //-----------------------------------------------
                    //インポート対象のDBのデータを取得する
                    DataTable datatype = XDBFileUtil.T_Datatype.Select(cn, string.Empty);

                    // The data type rows from the source replace the destination's inside one
                    // transaction, committed before channels are touched.
                    using (SQLiteTransaction tran = dstDB.BeginTransaction())
                    {
                        XDBFileUtil.T_Datatype.Replace(dstDB, datatype);

                        tran.Commit();
                    }

                    //チャネル情報のリフレッシュ
                    XDBFileUtil.T_Channel.Init(dstDB);

                    //-----------------------------------------------
                    ////チャネル更新
                    //-----------------------------------------------
                    //インポート対象のDBの設定を適用する。
                    DataTable Channel = XDBFileUtil.T_Channel.Select(cn, string.Empty);

                    // Runs after the destination's channel table has been reinitialised by
                    // T_Channel.Init. It is not wrapped in an explicit transaction.
                    XDBFileUtil.T_Channel.Update(dstDB, Channel);


                }

            }


            ////正規のDBファイルに保存
            XDBFileUtil.CopyDB(XDBFileUtil.WorkDB, XDBFileUtil.CurrentDB);

            // Set after the copy back, so even if the user later presses cancel, the caller is
            // told that channel data changed.
            this._isChannelUpdate = true;

            MessageBox.Show(Resources.IDS_MSG_WARNNING30, Resources.IDS_MSG_TITLE_APP, MessageBoxButtons.OK);

        }

        /// <summary>
        /// DB設定を適用ボタン押下時のDBチェック
        /// </summary>
        /// <param name="dbpath"></param>
        /// <returns></returns>
        private bool checkDB(string dbpath)
        {
            // Returns false after showing a message when the user declines migration, when the
            // version check fails, when access is denied, or on any other exception; true means
            // the file can be imported.
            try
            {
                //DBのバージョンチェック & マイグレーション
                if (XDBMigration.NeedForMigration(dbpath))
                {
                    //マイグレーションを行うか確認
                    DialogResult res = MessageBox.Show(Resources.IDS_MSG_WARNNING17, Resources.IDS_MSG_TITLE_APP,
                                                        MessageBoxButtons.YesNo);
                    if (res == DialogResult.No)
                    {
                        return false;
                    }
                    // Converts the selected file itself, not a copy, before its version is
                    // checked.
                    XDBMigration.ConvertV1ToV2(dbpath);
                }

                if (!XDBFileUtil.VersionCheck(dbpath))
                {
                    MessageBox.Show(Resources.IDS_MSG_WARNNING06, 
                        Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);

                    return false;
                }
            }
            catch (UnauthorizedAccessException)
            {
                //アクセス権がない
                MessageBox.Show(Resources.IDS_MSG_WARNNING10, 
                    Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            catch (Exception)
            {
                MessageBox.Show(Resources.IDS_MSG_WARNNING05,
                    Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            return true;

        }

    }
}
