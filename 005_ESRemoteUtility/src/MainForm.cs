using System;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using ESRemoteUtility.Control;

namespace ESRemoteUtility
{
    /// <summary>
    /// ESMStationHWTOOLのメインフォームクラス。
    /// </summary>
    public partial class MainForm : Form
    {
        /// <summary>
        /// ES Masterのフォルダ名称。
        /// </summary>
        public const string FOLDER_ESM = "ESM";
        /// <summary>
        /// ES Masterの実行形式ファイル名。
        /// </summary>
        public const string FILENAME_ESM = "ESMaster.exe";
        /// <summary>
        /// ES Masterのウィンドウタイトルバー名称。
        /// </summary>
        public const string ESM_NAME = "ES Master";
        /// <summary>
        /// ポート番号設定ファイルのファイル名。
        /// </summary>
        public const string FILENAME_ESM_PORT = "ESMport.ini";
        /// <summary>
        /// ESMrunコマンドのポート番号指定オプション。
        /// </summary>
        public const string ESM_CMDLINE_PORT = "/PORT:";
        /// <summary>
        /// ESMとのコール確立にかかるタイムアウト時間（ミリ秒）。
        /// </summary>
        private const int TIMEOUT_CALL_ESM = 20000;

        #region インポート関数
        /// <summary>
        /// 指定したウィンドウのハンドルを取得するインポート関数。
        /// </summary>
        /// <param name="lpClassName">ウィンドウのクラス名。</param>
        /// <param name="lpWindowName">ウィンドウの名称。</param>
        /// <returns>ウィンドウのハンドルが返ります。</returns>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        private static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

        /// <summary>
        /// 指定したウィンドウにメッセージを送信（投函）するインポート関数。
        /// </summary>
        /// <param name="hWnd">ウィンドウのハンドル。</param>
        /// <param name="Msg">送信（投函）するメッセージ。</param>
        /// <param name="wParam">送信（投函）するメッセージが持つ、WPARAMのパラメータ。</param>
        /// <param name="lParam">送信（投函）するメッセージが持つ、LPARAMのパラメータ。</param>
        /// <returns>指定したウィンドウが応答を行えた場合はtrue。それ以外はfalse。</returns>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        private static extern bool PostMessage(IntPtr hWnd, uint Msg, int wParam, int lParam);

        /// <summary>
        /// 現在アクティブ（自分自身）のプロセスIDを取得するインポート関数。
        /// </summary>
        /// <returns>自分自身のプロセスID。</returns>
        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        private static extern uint GetCurrentProcessId();

        /// <summary>
        /// Windowsのプロセスのスナップショットを取得するインポート関数。
        /// </summary>
        /// <param name="flags">
        /// スナップショットに含める要素を指定。
        /// 1～16bit目：追加情報。17～32bit目：含める要素。
        /// </param>
        /// <param name="processId">取得を希望するプロセスのID。</param>
        /// <returns>プロセスのスナップショットのハンドルが返ります。</returns>
        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        private static extern IntPtr CreateToolhelp32Snapshot(int flags, int processId);

        /// <summary>
        /// スナップショットに記録された最初のプロセスの情報を取得するインポート関数。
        /// </summary>
        /// <param name="hSnapshot">プロセスのスナップショットのハンドル。</param>
        /// <param name="ProcessEntry">プロセスの情報を格納するPROCESSENTRY32構造体。</param>
        /// <returns>プロセスの情報が取得できた場合はtrue。取得できない場合はfalse。</returns>
        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        private static extern bool Process32First(int hSnapshot, ref PROCESSENTRY32 ProcessEntry);

        /// <summary>
        /// スナップショットに記録された次のプロセスの情報を取得するインポート関数。
        /// </summary>
        /// <param name="hSnap">プロセスのスナップショットのハンドル。</param>
        /// <param name="ProcessEntry">プロセスの情報を格納するPROCESSENTRY32構造体。</param>
        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        private static extern bool Process32Next(int hSnap, ref PROCESSENTRY32 ProcessEntry);

        /// <summary>
        /// インポート関数。
        /// </summary>
        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        private static extern bool CloseHandle(int hObject);

        /// <summary>
        /// 指定のウィンドウハンドルを作成したスレッドとインスタンスのプロセスIDを取得します。
        /// </summary>
        /// <param name="hwnd">ウィンドウハンドル。</param>
        /// <param name="pdwProcessId"><paramref name="hwnd"/> で識別されたウィンドウを作成したプロセスを指定する変数のアドレス。</param>
        /// <returns>
        /// 戻り値はスレッド ID です。失敗すると 0 を返します。
        /// </returns>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        private static extern int GetWindowThreadProcessId(int hwnd, ref int pdwProcessId);

        /// <summary>
        /// スクリーン上の全トップレベルウィンドウに対し、指定されたアプリケーション定義のコールバック関数を渡します。
        /// </summary>
        /// <param name="lpEnumFunc"><see cref="EnumWindowsProcDelegate" />デリゲート へのポインター。</param>
        /// <param name="lParam">アプリケーションが持つ文字列のアドレス。</param>
        /// <returns>
        /// 列挙がすべてのトップレベル ウィンドウに達した、またはコールバック関数がリストを終了するために FALSE を返した場合は TRUE を返します。それ以外の場合、EnumWindows は FALSE を返します。
        /// </returns>
        [DllImport("user32.dll")]
        public static extern Int32 EnumWindows(EnumWindowsProcDelegate lpEnumFunc, Int32 lParam);
        #endregion

        #region プロパティ
        /// <summary>
        /// ES Masterに送信（POST）するメッセージを取得または設定する。
        /// </summary>
        public static int sndMsg;
        /// <summary>
        /// ES Masterに送信（POST）するメッセージの持つWPARAMパラメータを取得または設定する。
        /// </summary>
        public static int sndPara1;
        /// <summary>
        /// ES Masterに送信（POST）するメッセージの持つLPARAMパラメータを取得または設定する。
        /// </summary>
        public static int sndPara2;
        #endregion

        private int m_ServerPort;
        private bool m_blnCall;

        private MainFormWindowState thisFormStatus;
        private const int TIMEOUT_CMND = 3000;
        private const int RES_RETRY = 3;

        public const int WM_APP_WPARA_DISP = 10;
        public const int WM_APP_WPARA_DEL = 20;
        /// <summary>
        /// Windows keeps message numbers from 0x8000 to 0xBFFF for private use inside an
        /// application, so messages built on this value do not clash with system messages.
        /// </summary>
        public const int WM_APP = 0x8000;
        public const int WM_CLOSE = 0x0010;

        /// <summary>
        /// Passed to CreateToolhelp32Snapshot so that the snapshot lists every process in the
        /// system. With this flag the process ID argument is ignored.
        /// </summary>
        public const int TH32CS_SNAPPROCESS = 0x00000002;
        /// <summary>
        /// 296 bytes is nine 4-byte fields (36) plus a 260-byte executable name.
        /// PROCESSENTRY32.dwSize has to hold the structure size before Process32First is called.
        /// </summary>
        public const int SIZEOF_PROCESSENTRY32 = 296;

        /// <summary>
        /// The placeholder is filled with string.Format. For channel 2 the command becomes ":CHINFO
        /// CH2?".
        /// </summary>
        private const string CMD_GET_INFO = ":CHINFO CH{0}?";

        private const string CMD_INFO_DEV = ":INFO:DEV?";

        /// <summary>
        /// The placeholder is filled with string.Format. For device 1 the command becomes ":DEVINFO
        /// DEV1?".
        /// </summary>
        private const string CMD_DEV_INFO = ":DEVINFO DEV{0}?";

        private const string EXECUTE_TABLE_NAME = "RemoteExecTable";

        private const string PARAMETER_TABLE_NAME = "ParameterTable";

        /// <summary>
        /// Must equal the name of the tab page field declared in the designer. Keep both in step
        /// when renaming.
        /// </summary>
        private const string TAB_REMOTE_EXECUTE = "tabRemoteExec";

        /// <summary>
        /// Must equal the name of the tab page field declared in the designer. Keep both in step
        /// when renaming.
        /// </summary>
        private const string TAB_PARAMETER = "tabParameterSetting";

        private bool Cansel_Flag = false;

        private const int RESTART_WAIT_TIME = 150;

        private const int SETTIME_WAIT_TIME = 5;

        private const int ACTIVE_WAIT_TIME = 5;

        private bool viewFlg = true;

        /// <summary>
        /// Designer components are released only when called through Dispose(), not from the
        /// finalizer, because other managed objects may already be collected by then.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components starts as null and is only assigned when a container is created, so the
            // null check is needed.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
