/*
 * Chooses the UI language, exits if another instance is already running, then loads the settings
 * file and starts logging. It then runs MainForm until it closes and logs the end in a finally
 * block.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Net.NetworkInformation;
using Util;

namespace ESRemoteUtility {
	/// <summary>
	/// Program class
	/// </summary>
	static class Program {
		/// <summary>
		/// Entry point of the application
		/// </summary>
		[STAThread]
		static void Main() {
			//日本語表示チェック
			if(File.Exists(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "LANG_JA"))) {
				// Marker files in the program folder are checked in the order Japanese, English,
				// Chinese, and the first one found decides the language.
				System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("ja");
			} else if(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LANG_EN"))) {
				System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en");
			} else if(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LANG_ZH-CHS"))) {
				System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("zh-CHS");
			} else if((!System.Threading.Thread.CurrentThread.CurrentCulture.Name.StartsWith("ja")) && (!System.Threading.Thread.CurrentThread.CurrentCulture.Name.StartsWith("zh"))) {
				System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en");
			}
			// Worker threads (device calls, whose error texts are compared with this form's) take the same language.
			System.Globalization.CultureInfo.DefaultThreadCurrentUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
			
			//アプリケーションの二重起動チェック
			try {
				// If a previous instance is found, this one returns before reading the config or
				// opening the main form.
				if (MyProcess.ShowPrevProcess()) {
					//既に起動中の場合は終了
					return;
				}
				QBParameter.Globals.Clear();
				// The settings are cleared and then reloaded from SettingTool.config in the
				// startup folder before the form is created.
				QBParameter.Globals.ReadXmlFromFile(Application.StartupPath + "\\SettingTool.config");
				
				//ログ初期化
				Logger.ForDebug.Initialize(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\Omron\ESRemoteUtil");
				// The log folder lives under the user's ApplicationData.
				Logger.ForDebug.Write(LogLevel.Info, Application.ProductName, "START");
				
				Application.EnableVisualStyles();
				Application.SetCompatibleTextRenderingDefault(false);
				// Blocks until the main form closes.
				Application.Run(new MainForm());
			}
			finally {
				// Runs on every exit, including the early return and exceptions.
				Logger.ForDebug.Write(LogLevel.Info, Application.ProductName, "END");
			}
		}
	}
}
