/*
 * Serves as the application entry point. It picks the UI language, fills a missing price unit
 * setting, loads the configuration and debug log, then runs the main form either with no file or
 * with the first command-line argument. Any exception thrown inside the try block is logged
 * instead of propagated, and the shared database state is cleared and an end entry logged however
 * the run ends.
 */
using System;
using System.IO;
using System.Globalization;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

using MyFileIO.Exceptions;

using EnergyViewer.Forms;
using EnergyViewer.Properties;
using EnergyViewer.Common;

using Util;

namespace EnergyViewer
{
    internal static class Program
    {
        /// <summary>
        /// アプリケーションのメイン エントリ ポイントです。
		/// 
		/// 引数無しで実行されると、
		/// 実行パス以下の言語ファイルに基づいたresxで表示を変更し
		/// 最新のデータベースを表示する。
		/// 
		/// 引数に*.xdbを与えた場合は、多言語の状態を引き継いで
		/// そのxdbを表示する。
        /// </summary>
        [STAThread]
        static void Main(string[] argv)
        {
			#region --------- 言語ファイルの読み込みCultureInfo設定 ---------
			//言語ファイルが存在した場合
			string baseDir = AppDomain.CurrentDomain.BaseDirectory;
			// Marker files in the program folder are checked in this order, and the first one
			// found wins. With none present, the UI culture becomes English unless the system
			// culture starts with ja or zh. Afterwards, CurrentCulture is set to invariant, so
			// formatting, parsing and culture-sensitive string comparisons do not vary by system.
			if (File.Exists(Path.Combine(baseDir, "LANG_JA")))
			{
				Thread.CurrentThread.CurrentUICulture = new CultureInfo("ja");
			}
			else if (File.Exists(Path.Combine(baseDir, "LANG_EN")))
			{
				Thread.CurrentThread.CurrentUICulture = new CultureInfo("en");
			}
			else if (File.Exists(Path.Combine(baseDir, "LANG_ZH-CHS")))
			{
				Thread.CurrentThread.CurrentUICulture = new CultureInfo("zh-CHS");
			}
			else
			{
				//言語ファイルが存在しない場合
				//日本語, 中国語システムの場合はなにもしない
        		if (Thread.CurrentThread.CurrentCulture.Name.StartsWith("ja") == false &&
        		    Thread.CurrentThread.CurrentCulture.Name.StartsWith("zh") == false)
				{
					//英語をデフォルトにする
					Thread.CurrentThread.CurrentUICulture = new CultureInfo("en");
				}
			}
			//CurrentCulture変更
			Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
			
			#endregion
			#region price_tanniが未設定の場合に初期値を設定する
			// An empty price unit setting is replaced with the default from resources and saved,
			// so later reads see the stored value.
			if (Settings.Default.PriceTanni.ToString() == "")
			{
				Settings.Default.PriceTanni = Resources.IDS_PRICE;
				Settings.Default.Save(); Settings.Default.Reload();
			}

			#endregion
			
			#region try-catch
        	try
        	{
				//---------- Util.QBParameter.Globalsから情報を取得 ----------
				QBParameter.Globals.Clear();
				// Globals are cleared before reading so they hold only this file's values. The
				// file is read from the executable's folder.
				QBParameter.Globals.ReadXmlFromFile(Application.StartupPath + @"\EnergyViewer.config");
				// Debug logging goes under the user's application data folder and is set up before
				// the START entry.
				Logger.ForDebug.Initialize(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\Omron\EnergyViewer");
				Logger.ForDebug.Write(LogLevel.Info, Application.ProductName, "START");
				
				#region EnergyViewerの起動周り
	            Application.EnableVisualStyles();
	            Application.SetCompatibleTextRenderingDefault(false);
	            // Only the first argument is used; any further arguments are ignored.
	            if (argv.Length == 0)
	            {
	                Application.Run(new MainForm());
	            }
	            else
	            {
	                Application.Run(new MainForm(argv[0]));
	            }
	            #endregion
            }
        	catch (DataBrokenException dbEx)
        	{
				// Broken data is logged at Error level with its message only, while every other
				// caught exception is logged as FatalError with class, method and stack trace.
				Logger.ForDebug.Write(LogLevel.Error, Application.ProductName, dbEx.Message);
        	}
        	catch (ArgumentException argEx) 
        	{
				Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName,
				           argEx.Message + "{0}.{1} StackTrace:{2}",
				           MethodBase.GetCurrentMethod().ReflectedType.Name,
				           MethodBase.GetCurrentMethod().Name,
				           argEx.StackTrace);
        	}
        	catch(FileNotFoundException fileEx) 
        	{
				// The file, drive and directory handlers sit before IOException, from which those
				// types derive, because C# rejects a catch clause that follows a more general one.
				Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName,
				           fileEx.Message + "{0}.{1} StackTrace:{2}",
				           MethodBase.GetCurrentMethod().ReflectedType.Name,
				           MethodBase.GetCurrentMethod().Name,
				           fileEx.StackTrace);
        	} 
        	catch(DriveNotFoundException dirEx) 
        	{
				Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName,
				           dirEx.Message + "{0}.{1} StackTrace:{2}",
				           MethodBase.GetCurrentMethod().ReflectedType.Name,
				           MethodBase.GetCurrentMethod().Name,
				           dirEx.StackTrace);
        	} 
        	catch(DirectoryNotFoundException dirEx) 
        	{
				Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName,
				           dirEx.Message + "{0}.{1} StackTrace:{2}",
				           MethodBase.GetCurrentMethod().ReflectedType.Name,
				           MethodBase.GetCurrentMethod().Name,
				           dirEx.StackTrace);
        	} 
        	catch(IOException ioEx) 
        	{
				Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName,
				           ioEx.Message + "{0}.{1} StackTrace:{2}",
				           MethodBase.GetCurrentMethod().ReflectedType.Name,
				           MethodBase.GetCurrentMethod().Name,
				           ioEx.StackTrace);
        	}
        	catch(Exception ex) 
        	{
				// Anything not matched above ends here, so no exception from inside the try leaves
				// Main.
				Logger.ForDebug.Write(LogLevel.FatalError, Application.ProductName,
				           ex.Message + "{0}.{1} StackTrace:{2}",
				           MethodBase.GetCurrentMethod().ReflectedType.Name,
				           MethodBase.GetCurrentMethod().Name,
				           ex.StackTrace);
        	}
        	finally
        	{
        		// Runs on normal exit and after any logged exception, so the shared database state
        		// is cleared before END is written.
        		Common.XDBFileUtil.Clear();
        		Logger.ForDebug.Write(LogLevel.Info, Application.ProductName, "END");
        	}
        	#endregion
        }
    }
}
