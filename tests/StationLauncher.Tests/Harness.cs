using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;

namespace StationLauncher.Tests
{
    /// <summary>
    /// Runs launcher code in a child process started from a temporary launcher folder, so that
    /// Application.StartupPath is that folder and MONO_REGISTRY_PATH is read from the start.
    ///   path TOOL [KEY NAME VALUE]  seeds HKLM\KEY NAME=VALUE if given, then prints GetExeFilePath(TOOL) and WipInfo.WipVersion
    ///   click BUTTON                 shows MainForm and clicks the button
    ///   (no arguments)               stands for a tool: writes its base and working folders to started.txt in its base folder
    /// </summary>
    static class Harness
    {
        [STAThread]
        static void Main(string[] args)
        {
            if (args.Length == 0)
            {
                File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "started.tmp"),
                    AppDomain.CurrentDomain.BaseDirectory + "\n" + Environment.CurrentDirectory + "\n");
                File.Move(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "started.tmp"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "started.txt"));
                return;
            }
            Run(args);
        }

        // Apart from Main, so that a tool copy runs without the launcher beside it.
        static void Run(string[] args)
        {
            if (args[0] == "click")
            {
                using (var form = new MainForm())
                {
                    form.Show();
                    ((Button)form.Controls.Find(args[1], true)[0]).PerformClick();
                }
                return;
            }
            if (args.Length > 2)
            {
                using (RegistryKey key = Registry.LocalMachine.CreateSubKey(args[2]))
                {
                    key.SetValue(args[3], args[4]);
                }
            }
            Console.WriteLine(Const.GetExeFilePath((Const.ToolName)Enum.Parse(typeof(Const.ToolName), args[1])));
            Console.WriteLine(WipInfo.WipVersion);
        }
    }
}
