/*
 * Lists the paths of files that failed to load, and lets the user copy the selected paths to the
 * clipboard through the context menu or Ctrl+C. Ctrl+A selects every path. The constructor keeps
 * the caller's list and applies resource captions, and the Load handler fills the list box from
 * that list. The list box is sorted, so paths appear in alphabetical order, not in the order
 * given. Copying joins the selected paths, each trimmed, with a newline between them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace EnergyViewer.Forms
{
    /// <summary>
    /// ファイル読み込み時に失敗したファイルを表示するダイアログ
    /// </summary>
    public partial class OpenFileErrorDialog : Form
    {
        /// <summary>
        /// ファイル読み込み時に失敗したファイルのパス
        /// </summary>
        private List<string> errPaths;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public OpenFileErrorDialog(List<string> errPaths)
        {
            // ResourceSetting must follow InitializeComponent, because it writes to controls
            // created there.
            this.InitializeComponent();
            ResourceSetting();
            // Only the reference is stored, so additions to the caller's list made before Load
            // still appear in the dialog.
            this.errPaths = errPaths;
        }

        /// <summary>
        /// OKボタン押下時イベント
        /// ウィンドウを閉じる
        /// </summary>
        /// <param name="sender">イベント送信元</param>
        /// <param name="e">イベント</param>
        private void btnOk_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// ToolStripMenuItemCopy押下時イベント
        /// クリップボードにパスリストを設定
        /// </summary>
        /// <param name="sender">イベント送信元</param>
        /// <param name="e">イベント引数</param>
        private void ToolStripMenuItemCopy_Click(object sender, EventArgs e)
        {
            this.setClipboard();
        }

        /// <summary>
        /// ダイアログOPEN時イベント
        /// 失敗ファイルリストボックスの初期化
        /// </summary>
        /// <param name="sender">イベント送信元</param>
        /// <param name="e">イベント引数</param>
        private void OpenFileErrorDialog_Load(object sender, EventArgs e)
        {
            // The list must not be null by Load, since a foreach over null throws.
            this.lstErroFilePaths.Items.Clear();
            foreach (string path in this.errPaths)
            {
                this.lstErroFilePaths.Items.Add(path);
            }
        }

        /// <summary>
        /// 選択中のアイテムをクリップボードに格納する
        /// </summary>
        private void setClipboard()
        {
            // With nothing selected, the clipboard keeps its earlier contents. This also keeps an
            // empty string away from Clipboard.SetText, which rejects it.
            if (lstErroFilePaths.SelectedItems.Count == 0)
            {
                return;
            }

            StringBuilder sb = new StringBuilder();
            // Selected items come in list order, which is sorted order here.
            foreach (String item in lstErroFilePaths.SelectedItems)
            {
                // The separator goes only between items, so selecting "a" and " b " gives "a\nb"
                // with no trailing newline.
                if (sb.Length > 0)
                {
                    sb.Append('\n');
                }
                sb.Append(item.Trim());
            }
            Clipboard.SetText(sb.ToString());
        }

        /// <summary>
        /// ListBoxのアイテムをすべて選択する
        /// </summary>
        private void selectAll()
        {
            if (lstErroFilePaths.Items.Count == 0)
            {
                return;
            }
            // SelectedIndex is assigned for each index from first to last, so the last path ends
            // up as the current item.
            for (int i = 0; i < lstErroFilePaths.Items.Count; i++)
            {
                lstErroFilePaths.SelectedIndex = i;
            }
        }

        /// <summary>
        /// キー押下時イベント
        /// コピー、全選択
        /// </summary>
        /// <param name="sender">イベントの送信元</param>
        /// <param name="e">イベント引数</param>
        private void lstErroFilePaths_KeyDown(object sender, KeyEventArgs e)
        {
            // Only the Control bit is tested, so Ctrl+Shift+C also copies.
            if (e.KeyCode == Keys.C && (e.Modifiers & Keys.Control) == Keys.Control)
            {
                this.setClipboard();
            }
            // This is a separate check, not an else branch, so each key press is tested against
            // both shortcuts.
            if (e.KeyCode == Keys.A && (e.Modifiers & Keys.Control) == Keys.Control)
            {
                this.selectAll();
            }
        }

        /// <summary>
        /// リソース情報の設定を行う
        /// </summary>
        private void ResourceSetting()
        {
            label1.Text = Properties.Resources.IDS_FRM_OPENFILEERROR_LBL;
            ToolStripMenuItemCopy.Text = Properties.Resources.IDS_FRM_OPENFILEERROR_TOOLSTRIPMENUITEM_COPY;
            this.Text = Properties.Resources.IDS_FRM_OPENFILEERROR_TEXT;
            btnOk.Text = Properties.Resources.IDS_BTN_CLOSE;
        }
    }
}
