/*
 * Picks the UI language from marker files in the application folder, then opens MainForm only when
 * Util.MyProcess.ShowPrevProcess returns false.
 */
using System;
using System.Threading;
using System.Windows.Forms;

namespace StationLauncher
{
	static class Program
	{
		/// <summary>
		/// アプリケーションのメイン エントリ ポイントです。
		/// </summary>
		[STAThread]
		static void Main()
		{
            // デフォルトアプリケーションルートフォルダ
            string appRootpath = System.AppDomain.CurrentDomain.BaseDirectory;

            /// 言語ファイルチェック
            // 日本語ファイルの存在チェック。存在するなら CurrentUICulture を ja で設定する。
            System.String langfileJP = System.IO.Path.Combine(appRootpath, "LANG_JA");
            // Marker files are checked in the order LANG_JA, LANG_EN, LANG_ZH-CHS and the first
            // one found wins, so with both LANG_EN and LANG_ZH-CHS present the UI is English.
            if (System.IO.File.Exists(langfileJP))
            {
                System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("ja");
            }
            else
            {
                // 英語ファイルの存在チェック。存在するなら CurrentUICulture を en で設定する。
                System.String langfileEN = System.IO.Path.Combine(appRootpath, "LANG_EN");
                if (System.IO.File.Exists(langfileEN))
                {
                    System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en");
                }
                else
                {
                    // 中国語ファイルの存在チェック。存在するなら CurrentUICulture を zh-CHS で設定する。
                    System.String langfileZH = System.IO.Path.Combine(appRootpath, "LANG_ZH-CHS");
                    if (System.IO.File.Exists(langfileZH))
                    {
                        System.Threading.Thread.CurrentThread.CurrentUICulture =
                            new System.Globalization.CultureInfo("zh-CHS");
                    }
                    else
                    {
                        // すべて存在しない場合、OS のデフォルト言語で設定する
                        // 日本語・中国語以外の場合、英語で表示する。
                        if (!System.Threading.Thread.CurrentThread.CurrentCulture.Name.StartsWith("ja") &&
                            !System.Threading.Thread.CurrentThread.CurrentCulture.Name.StartsWith("zh"))
                        {
                            // The test uses CurrentCulture, the regional format culture, not the
                            // UI culture: de-DE gives English, while ja-JP or zh-TW leaves the UI
                            // culture as the OS set it.
                            System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en");
                        }
                    }
                }
            }

			//プロセスが存在しないときだけフォームを開く
            if (!Util.MyProcess.ShowPrevProcess())
            {
                // The culture must be set before MainForm is constructed so its resources load in
                // that language, and SetCompatibleTextRenderingDefault must run before any window
                // is created.
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new MainForm());
            }
		}
	}
}
