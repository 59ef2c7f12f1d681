/*
 * Asks whether CSV output should cover all data or only the displayed data, and reports the choice
 * through IsAll once the dialog closes. The Shown handler replaces the designer captions with
 * resource strings and checks the view option, so the view option is the default each time the
 * form is shown. IsAll is written only when OK is clicked. On cancel it keeps its earlier value,
 * which is false for a new instance, so callers should read it only after an OK result.
 */
using System;
using System.Windows.Forms;

namespace EnergyViewer.Forms
{
    /// <summary>
    /// ＣＳＶ出力の際の設定ダイアログ
    /// </summary>
    public partial class CsvOutputSettingsDialog : Form
    {
        #region 公開プロパティ

        /// <summary>
        /// 全データかどうか
        /// </summary>
        public bool IsAll
        {
            get { return _isAll; }
        }

        #endregion

        /// <summary>
        /// CsvOutputSettingsDialogクラスのコンストラクタ
        /// </summary>
        public CsvOutputSettingsDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ウィンドウ表示時に表示文字列の設定を行う
        /// </summary>
        /// <param name="sender">送信元</param>
        /// <param name="e">イベント引数</param>
        private void CsvOutputSettingsDialog_Shown(object sender, EventArgs e)
        {
            //リソース情報の設定
            ResourceSetting();
        }

        /// <summary>
        /// ＯＫボタン押下時のイベントハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OkButton_Click(object sender, EventArgs e)
        {
            // The two radio buttons share one container, so if the all-data button is not checked,
            // the view button is, and the result is false.
            if (AllRadioButton.Checked)
            {
                _isAll = true;
            }
            else
            {
                _isAll = false;
            }

            // DialogResult is set before Close so a ShowDialog caller can tell OK from Cancel.
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// キャンセルボタンクリック時の処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CloseButton_Click(object sender, EventArgs e)
        {
            // Cancel leaves _isAll untouched.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// リソース情報の設定を行う
        /// </summary>
        private void ResourceSetting()
        {
            // These captions run from the Shown handler, so they overwrite the designer's fixed
            // texts every time the form appears.
            this.Text = Properties.Resources.IDS_FRM_CSV_GRAPH_LBL;
            OutputTextLabel.Text = Properties.Resources.IDS_FRM_CSV_GRAPH_RANGE_OUTPUT;
            AllRadioButton.Text = Properties.Resources.IDS_FRM_CSV_GRAPH_RANGE_ALL;
            ViewRadioButton.Text = Properties.Resources.IDS_FRM_CSV_GRAPH_RANGE_VIEW;
            OkButton.Text = Properties.Resources.IDS_BTN_OK;
            CloseButton.Text = Properties.Resources.IDS_BTN_CANCEL;

            //デフォルトはView
            this.ViewRadioButton.Checked = true;
        }
    }
}
