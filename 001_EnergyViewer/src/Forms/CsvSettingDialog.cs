using System;
using System.Windows.Forms;

using EnergyViewer.Properties;

namespace EnergyViewer.Forms
{
    /// <summary>
    /// ＣＳＶ出力の文字コード設定ダイアログ
    /// </summary>
    public partial class CsvSettingDialog : Form
    {
        /// <summary>
        /// CsvSettingDialogクラスのコンストラクタ
        /// </summary>
        public CsvSettingDialog()
        {
            InitializeComponent();

            this.Text = Resources.IDS_FRM_CSVSETTING_LBL;
            Utf8RadioButton.Text = Resources.IDS_FRM_CSVSETTING_UTF8_LBL;
            AnsiRadioButton.Text = Resources.IDS_FRM_CSVSETTING_ANSI_LBL;
            OkButton.Text = Resources.IDS_BTN_OK;
            CloseButton.Text = Resources.IDS_BTN_CANCEL;

            // The saved choice is shown; CSVUtil writes UTF-8 when it is set, else the system ANSI code page.
            Utf8RadioButton.Checked = Settings.Default.UTF8Encoding;
            AnsiRadioButton.Checked = !Settings.Default.UTF8Encoding;
        }

        /// <summary>
        /// ＯＫボタン押下時：選択を保存する
        /// </summary>
        private void OkButton_Click(object sender, EventArgs e)
        {
            Settings.Default.UTF8Encoding = Utf8RadioButton.Checked;
            Settings.Default.Save();

            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// キャンセルボタンクリック時の処理
        /// </summary>
        private void CloseButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
