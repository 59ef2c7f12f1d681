using System;
using System.Data;
using System.Windows.Forms;

using EnergyViewer.Properties;

namespace EnergyViewer.Forms
{
    /// <summary>
    /// 集計する機器チャンネルの選択
    /// </summary>
    public partial class SelectChannelDialog : Form
    {
        /// <summary>
        /// 選択対象の機器チャンネル（列：チェック, 機器名, チャンネル, ChannelType）
        /// </summary>
        private DataTable _channelTable;

        /// <summary>
        /// The ticks are written into the given table itself; SummaryDialog reads them from it.
        /// </summary>
        /// <param name="channelTable">選択対象の機器チャンネル</param>
        public SelectChannelDialog(DataTable channelTable)
        {
            InitializeComponent();
            _channelTable = channelTable;

            this.Text = Resources.IDS_FRM_SELECTCHANNEL_LBL;
            TitleLabel.Text = Resources.IDS_FRM_SELECTCHANNEL_TITLE_LBL;
            OkButton.Text = Resources.IDS_BTN_OK;
            CloseButton.Text = Resources.IDS_BTN_CANCEL;

            ChannelGrid.DataSource = _channelTable;
        }

        /// <summary>
        /// 列の設定（バインドのたびに列が作り直されるため、ここで行う）
        /// </summary>
        private void ChannelGrid_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            // チェック
            ChannelGrid.Columns[0].Width = 50;
            // 機器名
            ChannelGrid.Columns[1].Width = 160;
            ChannelGrid.Columns[1].ReadOnly = true;
            // チャンネル
            ChannelGrid.Columns[2].Width = 200;
            ChannelGrid.Columns[2].ReadOnly = true;
            // チャンネル種別
            ChannelGrid.Columns[3].Visible = false;
        }

        /// <summary>
        /// [OK]ボタン：チャンネルが１つも選択されていなければ閉じない
        /// </summary>
        private void OkButton_Click(object sender, EventArgs e)
        {
            // A tick still being edited is committed to the table first.
            ChannelGrid.EndEdit();
            BindingContext[_channelTable].EndCurrentEdit();

            DataRow[] chkDR = _channelTable.Select(string.Format("[{0}] = '{1}'", _channelTable.Columns[0].ColumnName, true));
            if (chkDR.Length <= 0)
            {
                MessageBox.Show(
                        Resources.IDS_MSG_WARNNING16,
                        Resources.IDS_MSG_TITLE_WARNING,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning
                    );
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// [キャンセル]ボタン
        /// </summary>
        private void CloseButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
