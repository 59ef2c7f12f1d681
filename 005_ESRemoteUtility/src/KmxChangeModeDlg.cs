/*
 * Builds a fixed-size modal dialog in code that shows target devices in a read-only three-column
 * grid and offers three modes in a drop-down list. The caller assigns TargetList before showing
 * the dialog and reads Mode after it closes.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ESRemoteEpcIF;
using ESRemoteUtility.Properties;

namespace ESRemoteUtility
{
    /// <summary>
    /// KMXのモード変更ダイアログ：対象機器を示し、変更後のモード（EpcModeType）を選ばせる。
    /// </summary>
    public class KmxChangeModeDlg : Form
    {
        private readonly DataGridView grid = new DataGridView();
        private readonly ComboBox cmbMode = new ComboBox();

        public KmxChangeModeDlg()
        {
            Text = Resources.IDS_FRM_MAIN_TEXT;
            ClientSize = new Size(420, 260);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            StartPosition = FormStartPosition.CenterParent;

            grid.SetBounds(12, 12, 396, 160);
            grid.ReadOnly = true;
            grid.AllowUserToAddRows = false;
            grid.RowHeadersVisible = false;
            // These are unbound columns, filled in the order name, serial number, IP address by
            // the rows that TargetList adds.
            grid.Columns.Add("Device_Name", Resources.IDS_FRM_MAIN_TEXTBOXCOLUMN_MODEL_HEADER);
            grid.Columns.Add("Serial_No", "Serial No.");
            grid.Columns.Add("IP_Address", Resources.IDS_FRM_MAIN_TEXTBOXCOLUMN_IP_HEADER);

            cmbMode.SetBounds(12, 184, 200, 20);
            cmbMode.DropDownStyle = ComboBoxStyle.DropDownList;
            // 項目の並びは EpcModeType の値（NORMAL, SETTING_CHANGE, FTP）
            cmbMode.Items.AddRange(new object[] { Resources.IDS_FRM_KMX_MODE_RUN, Resources.IDS_FRM_KMX_MODE_KM_SETTINGS, Resources.IDS_FRM_KMX_MODE_FTP });
            // Preselects the item at NORMAL's numeric value, so Mode is valid even if the user
            // changes nothing.
            cmbMode.SelectedIndex = (int)EpcModeType.NORMAL;

            Button ok = new Button();
            ok.Text = Resources.IDS_FRM_ERRDLG_BTN_OK;
            ok.DialogResult = DialogResult.OK;
            ok.SetBounds(226, 222, 88, 25);
            Button cancel = new Button();
            cancel.Text = Resources.IDS_FRM_ERRDLG_BTN_CANCEL;
            cancel.DialogResult = DialogResult.Cancel;
            cancel.SetBounds(320, 222, 88, 25);
            AcceptButton = ok;
            CancelButton = cancel;
            Controls.AddRange(new System.Windows.Forms.Control[] { grid, cmbMode, ok, cancel });
        }

        /// <summary>
        /// 対象機器 {機器名, シリアル番号, IPアドレス} の一覧。
        /// </summary>
        public List<string[]> TargetList
        {
            set
            {
                // Clearing first makes each assignment replace the list instead of appending to
                // it.
                grid.Rows.Clear();
                foreach (string[] device in value)
                {
                    // Each array becomes one row, and its elements fill the columns from left to
                    // right.
                    grid.Rows.Add(device);
                }
            }
        }

        /// <summary>
        /// 選ばれたモード（EpcModeType の値）。
        /// </summary>
        public int Mode
        {
            // The drop-down list style forbids typed text, so this is the index of one of the
            // three items, which the caller takes as the mode value. It can be read whether the
            // dialog ended with OK or Cancel.
            get { return cmbMode.SelectedIndex; }
        }
    }
}
