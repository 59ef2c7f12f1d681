/*
 * Holds the program's shared read-only settings: a per-process temporary work folder, the channel
 * definition tables from Definition, string codes for summary types and flags, display formats,
 * colors, fonts, rounding digits, a hole-data marker value and one shared JSON serializer. Every
 * field is static readonly, so each is set once when the class is first used and is then read from
 * anywhere.
 */
using MyFileIO;
using System.Data;
using System.Data.SQLite;
using System.Drawing;
using System.IO;
using System.Web.Script.Serialization;

namespace EnergyViewer.Common
{
    public static class Constants
    {
        /// <summary>
        /// Must stay above WORK_DIR, because static initializers run in textual order and WORK_DIR
        /// reads this value.
        /// </summary>
        private static readonly string _WORK_BASE = Path.Combine(Path.GetTempPath(), "EnergyViewer");
        /// <summary>
        /// Appending the process id gives each running instance its own folder; with process id
        /// 1234 the result is EnergyViewer\1234 under the temp path. Path.Combine only builds the
        /// path and does not create the folder.
        /// </summary>
        public static readonly string WORK_DIR = Path.Combine(_WORK_BASE,
                                                              System.Diagnostics.Process.GetCurrentProcess().Id.ToString());

        // チャンネル種別定義テーブル
        public static readonly DataTable CHANNEL_TYPE_INFO_DT = Definition.ChannelTypeInfo;
        // 機種別チャンネル定義テーブル
        public static readonly DataTable MODEL_CHANNEL_INFO_DT = Definition.ModelChannelInfo;

        // 集計種別
        public static readonly string SUMMARY_TYPE_SUM = "1";
        /// <summary>
        /// Summary types are string codes "1" to "4", so they must be compared as strings, not
        /// numbers.
        /// </summary>
        public static readonly string SUMMARY_TYPE_AVG = "2";
        public static readonly string SUMMARY_TYPE_MAX = "3";
        public static readonly string SUMMARY_TYPE_MIN = "4";
        public static readonly string SUMMARY_INTEGRAL = "INTEGRAL";

        // 仮想チャンネルかどうかのフラグ
        public static readonly string IS_VIRTUAL_OFF = "0";

        // 積算サマリ種別名
        public static readonly string CHANNEL_TYPE__INTEGRAL = "INTEGRAL_POWER_CONSUMPTION";

        // 電力換算印刷対象
        public static readonly string ENERGY_FLG_ON = "1";

        // 印刷対象/非対象
        public static readonly string LOG_FLG_ON = "1";

        // 元計測データ
        public static readonly string MAINDATA_ON = "1";

        /// <summary>
        /// Gives a 24-hour time to the minute with no seconds; in .NET the "/" here is replaced by
        /// the current culture's date separator.
        /// </summary>
        public static readonly string GRAPH_DATE_FORMAT = "yyyy/MM/dd HH:mm";

        // ヘルプファイル
        public static readonly string HELP_FILE_NAME = "StationUtility.pdf";
        /// <summary>
        /// StartupPath is the executable's folder, so the help PDF must sit beside the program.
        /// </summary>
        public static readonly string HELP_FILE_PATH = Path.Combine(System.Windows.Forms.Application.StartupPath, HELP_FILE_NAME);

        // グリッドの背景色
        public static readonly Color GRID_BACK_COLOR = Color.FromArgb(235, 235, 235);
        // グラフで非表示のものを表示する際の色
        public static readonly Color DUMMY_COLOR = Color.FromArgb(0, 0, 0);

        // グラフの色をグリッドで表示させるフォント情報
        public static readonly Font BAR_GRID_COLOR_FONT = new Font("Wingdings", 14);

        // 合計値のくくりの桁数
        public static readonly int ROUND_KETA_SUM = 3;
        // 料金合計値のくくりの桁数
        public static readonly int ROUND_KETA_PRICE = 2;
        // CO2排出量のくくりの桁数
        public static readonly int ROUND_KETA_CO2 = 5;

        // ホールデータ
        public static readonly double HOLE_VALUE = -9999;

        //  合計値取得用のSQL文
        public static readonly string SUMMARY_COL = "sum";

        /// <summary>
        /// A single serializer instance, created during class initialization and reused by every
        /// caller.
        /// </summary>
        public static readonly JavaScriptSerializer JS_SERIALIZER = new JavaScriptSerializer();
    }
}
