// Stand-in for WipES.exe, the SD data viewer (an outside program, not in this repository).
// The launcher (008_StationLauncher) starts it from <launcher>\SDViewerES\WipES.exe; it only
// opens a window saying what it stands in for.
using System;
using System.Windows.Forms;

namespace WipES
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            var form = new Form { Text = "WipES (stand-in)", Width = 420, Height = 160, StartPosition = FormStartPosition.CenterScreen };
            form.Controls.Add(new Label
            {
                Dock = DockStyle.Fill,
                TextAlign = System.Drawing.ContentAlignment.MiddleCenter,
                Text = "Stand-in for WipES.exe, the SD data viewer.\nThe real viewer is an outside program and is not part of this build.\nStarted from: " + Application.StartupPath
            });
            Application.Run(form);
        }
    }
}
