/*
 * Runs the launcher window: each button's Tag holds a tool name, and one shared click handler
 * turns that name into a full path through Const.GetExeFilePath. It starts the target with the
 * target's folder as the working directory, and on Unix it retries an existing file through
 * xdg-open.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace StationLauncher
{
    /// <summary>
    /// ランチャー画面：ツールごとのボタンで、そのツール（またはヘルプページ）を起動する
    /// </summary>
    public partial class MainForm : Form
    {
        public MainForm()
        {
            InitializeComponent();
        }

        // 各ボタンの Tag にツール名を持つ
        private void btnTool_Click(object sender, EventArgs e)
        {
            // GetFullPath で区切り文字をそろえる（Mono は起動したプログラムのフォルダをこのパスから決める）
            string path = Path.GetFullPath(Const.GetExeFilePath((Const.ToolName)((Control)sender).Tag));
            // The outer catch also takes a failed xdg-open and any Win32Exception the filter let
            // through, and shows each with the attempted path.
            try
            {
                try
                {
                    // ツールのフォルダから起動する
                    Process.Start(new ProcessStartInfo(path) { WorkingDirectory = Path.GetDirectoryName(path) });
                }
                catch (System.ComponentModel.Win32Exception) when (Environment.OSVersion.Platform == PlatformID.Unix && File.Exists(path))
                {
                    // Mono の Process.Start は .html などの文書を xdg-open に渡さないため、xdg-open で開く
                    Process.Start("xdg-open", "\"" + path + "\"");
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message + Environment.NewLine + path, Text);
            }
        }
    }
}
