/*
 * Builds a fixed-size modal dialog in code that shows the Device_Name of each row of the given
 * table in a read-only grid, with OK and Cancel buttons that close it with their DialogResult. A
 * right-click menu on the grid copies the same names to the clipboard, one per line.
 */
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ESRemoteUtility.Properties;

namespace ESRemoteUtility
{
    /// <summary>
    /// コマンドを送らない機器の一覧を示し、残りの機器に送るか（OK）やめるか（キャンセル）を選ばせるダイアログ。
    /// </summary>
    public class ErrDialog : Form
    {
        private readonly DataGridView grid = new DataGridView();

        /// <param name="devices">Device_Name 列を持つ機器の表。</param>
        public ErrDialog(DataTable devices)
        {
            Text = Resources.IDS_FRM_ERRDLG_TEXT;
            ClientSize = new Size(420, 280);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            StartPosition = FormStartPosition.CenterParent;

            Label lbl1 = new Label();
            lbl1.Text = Resources.IDS_FRM_ERRDLG_LBL1;
            lbl1.SetBounds(12, 9, 396, 30);
            grid.SetBounds(12, 42, 396, 160);
            grid.ReadOnly = true;
            grid.AllowUserToAddRows = false;
            grid.RowHeadersVisible = false;
            // Without this, every column of the bound table would also appear; only the
            // Device_Name column defined below is shown.
            grid.AutoGenerateColumns = false;
            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
            column.DataPropertyName = "Device_Name";
            column.HeaderText = Resources.IDS_FRM_ERRDLG_TEXTBOXCOLUMN_MODEL_HEADER;
            column.Width = 370;
            grid.Columns.Add(column);
            grid.DataSource = devices;
            // 一覧をクリップボードへコピーするメニュー
            ContextMenuStrip menu = new ContextMenuStrip();
            menu.Items.Add(Resources.IDS_FRM_ERRDLG_TOOSTRIPMENUITEM_COPY, null, delegate
            {
                StringBuilder text = new StringBuilder();
                // Reads from the table rather than the grid, so the copied text follows the
                // table's row order even if the grid has been sorted.
                foreach (DataRow row in devices.Rows)
                {
                    text.AppendLine(row["Device_Name"].ToString());
                }
                Clipboard.SetText(text.ToString());
            });
            grid.ContextMenuStrip = menu;
            Label lbl2 = new Label();
            lbl2.Text = Resources.IDS_FRM_ERRDLG_LBL2;
            lbl2.SetBounds(12, 212, 396, 20);

            Button ok = new Button();
            ok.Text = Resources.IDS_FRM_ERRDLG_BTN_OK;
            // A DialogResult on each button closes the modal dialog and becomes ShowDialog's
            // result. AcceptButton and CancelButton map Enter and Esc to these buttons.
            ok.DialogResult = DialogResult.OK;
            ok.SetBounds(226, 242, 88, 25);
            Button cancel = new Button();
            cancel.Text = Resources.IDS_FRM_ERRDLG_BTN_CANCEL;
            cancel.DialogResult = DialogResult.Cancel;
            cancel.SetBounds(320, 242, 88, 25);
            AcceptButton = ok;
            CancelButton = cancel;
            Controls.AddRange(new System.Windows.Forms.Control[] { lbl1, grid, lbl2, ok, cancel });
        }
    }
}
