/*
 * Holds the THX parameter table and converts each setting between the integer the device stores
 * and the decimal shown in the settings grid. The constructor builds the table. ReadParam divides
 * each integer fetched through the command object by the row's scale factor, and WriteParam
 * multiplies back before sending. CheckParam rounds an edited cell to the row's format and tests
 * it against the row's range. Unlike the KMX mapping, the check looks at the edited value alone
 * and ignores the rest of the grid row.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using ESRemoteEpcIF.Properties;

namespace ESRemoteEpcIF
{
    /// <summary>
    /// THXパラメータクラス
    /// </summary>
    public class EPC_THX21 : IEpc
    {
        /// <summary>
        /// パラメータNo
        /// </summary>
        public enum ParamNo : int
        {
            /// <summary>
            /// アクションモード
            /// </summary>
            ACTION_MODE = 1,
            /// <summary>
            /// 計測モード
            /// </summary>
            MEASUREMENT_MODE,
            /// <summary>
            /// 記録モード
            /// </summary>
            RECORDING_MODE,
            /// <summary>
            /// 計測停止時の画面表示
            /// </summary>
            SLEEP_SCREEN_DISPLAY,
            /// <summary>
            /// 計測周期
            /// </summary>
            MEASUREMENT_CYCLE,
            /// <summary>
            /// アラームモード
            /// </summary>
            ALARM_HOLD,
            /// <summary>
            /// アラーム1上限設定値
            /// </summary>
            ALARM1_UPPER_LIMIT,
            /// <summary>
            /// アラーム1下限設定値
            /// </summary>
            ALARM1_LOWER_LIMIT ,
            /// <summary>
            /// アラーム2上限設定値
            /// </summary>
            ALARM2_UPPER_LIMIT ,
            /// <summary>
            /// アラーム2下限設定値
            /// </summary>
            ALARM2_LOWER_LIMIT,
        }

        /// <summary>
        /// 情報種別
        /// </summary>
        private enum InfoNo : int
        {
            /// <summary>
            /// パラメータNo
            /// </summary>
            PARAM_NO = 0,
            /// <summary>
            /// 最小値
            /// </summary>
            VALUE_MIN,
            /// <summary>
            /// 最大値
            /// </summary>
            VALUE_MAX,
            /// <summary>
            /// 格式
            /// </summary>
            VALUE_FORMAT,
            /// <summary>
            /// 係数
            /// </summary>
            VALUE_COEFFICIENT,
            /// <summary>
            /// メッセージ
            /// </summary>
            MESSAGE,
        }

        // パラメータ情報
        private Dictionary<string, object[]> m_paramInfo = new Dictionary<string, object[]>();
        // パラメータ値
        private Dictionary<string, object> m_paramData = new Dictionary<string, object>();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public EPC_THX21()
        {
            // Rows follow InfoNo order: parameter number, min and max as strings, format, int
            // scale factor and out-of-range message. ACTION_MODE has a ParamNo value but no row,
            // so it is not read, written or checked here.
            m_paramInfo["Measurement_Mode"] = new object[] { (int)ParamNo.MEASUREMENT_MODE, "0", "3", "G", 1, "" };
            m_paramInfo["Recording_Mode"] = new object[] { (int)ParamNo.RECORDING_MODE, "0", "1", "G", 1, "" };
            m_paramInfo["Sleep_Screen_Display"] = new object[] { (int)ParamNo.SLEEP_SCREEN_DISPLAY, "0", "1", "G", 1, "" };
            // The measurement cycle accepts only 3 to 12, inclusive.
            m_paramInfo["Measurement_Cycle"] = new object[] { (int)ParamNo.MEASUREMENT_CYCLE, "3", "12", "G" , 1, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_CYCLE_THX21};
            m_paramInfo["Alarm_Hold"] = new object[] { (int)ParamNo.ALARM_HOLD, "0", "1", "G", 1, "" };
            // Alarm limits use one decimal and a factor of 10: a displayed -20.0 is written as
            // -200, and a read of 235 is shown as 23.5.
            m_paramInfo["Alarm1_Upper_Limit"] = new object[] { (int)ParamNo.ALARM1_UPPER_LIMIT, "-20.0", "60.0", "F1", 10, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1};
            m_paramInfo["Alarm1_Lower_Limit"] = new object[] { (int)ParamNo.ALARM1_LOWER_LIMIT, "-20.0", "60.0", "F1" , 10, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1};
            m_paramInfo["Alarm2_Upper_Limit"] = new object[] { (int)ParamNo.ALARM2_UPPER_LIMIT, "0.0", "100.0", "F1", 10, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM2};
            m_paramInfo["Alarm2_Lower_Limit"] = new object[] { (int)ParamNo.ALARM2_LOWER_LIMIT, "0.0", "100.0", "F1", 10, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM2};
        }


        /// <summary>
        /// パラメータを読み込む
        /// </summary>
        /// <param name="cmd">通信クラスインスタンス</param>
        public Dictionary<string, object> ReadParam(EPCIfCommand cmd)
        {
            int tmpData;
            // Makes one GetData call per row, in the table's enumeration order. The results fill
            // the shared m_paramData, which is returned as it is rather than copied.
            foreach (string key in m_paramInfo.Keys)
            {
                tmpData = cmd.GetData((int)m_paramInfo[key][(int)InfoNo.PARAM_NO]);
                m_paramData[key] = ((decimal)tmpData / (decimal)(int)m_paramInfo[key][(int)InfoNo.VALUE_COEFFICIENT]);
            }
            return m_paramData;
        }

        /// <summary>
        /// パラメータを書き込む
        /// </summary>
        /// <param name="cmd">通信クラスインスタンス</param>
        /// <param name="dict">パラメータ値</param>
        public void WriteParam(EPCIfCommand cmd, Dictionary<string, object> dict)
        {
            // Keys without a table row are skipped. Each value must be a boxed decimal for the
            // unbox to succeed, and the scaled product is truncated toward zero, so 23.45 * 10 =
            // 234.5 is sent as 234.
            foreach (string key in dict.Keys)
            {
                if (m_paramInfo.ContainsKey(key))
                {
                    cmd.SetData((int)m_paramInfo[key][(int)InfoNo.PARAM_NO],
                        (int)((decimal)dict[key] * (decimal)(int)m_paramInfo[key][(int)InfoNo.VALUE_COEFFICIENT]));
                }
            }
        }

        /// <summary>
        /// サーバ値のチェック
        /// </summary>
        /// <param name="name">キー値</param>
        /// <param name="data">表示値</param>
        /// <param name="deviceData">DataGrid行データ</param>
        /// <returns>パラメータ値</returns>
        public Dictionary<string, object> CheckParam(string name, string data, DataGridViewRow deviceData)
        {
            Dictionary<string, object> ret = new Dictionary<string, object>();

            // Names outside the table get CHECK_NONE with an empty message and value.
            if (!m_paramInfo.ContainsKey(name))
            {
                ret["RESULT"] = EPCFactory.ResultCode.CHECK_NONE;
                ret["MESSAGE"] = "";
                ret["VALUE"] = "";
                return ret;
            }

            EPCFactory.ResultCode rslt = EPCFactory.ResultCode.CHECK_OK;
            string msg = (string)m_paramInfo[name][(int)InfoNo.MESSAGE];
            string val = data;

            try
            {
                decimal min = decimal.Parse((string)m_paramInfo[name][(int)InfoNo.VALUE_MIN]);
                decimal max = decimal.Parse((string)m_paramInfo[name][(int)InfoNo.VALUE_MAX]);
                decimal tempvalue = decimal.Parse(data);
                // Formatting with the row's pattern rounds before the range test: with F1, 60.04
                // becomes 60.0 and passes, while 60.06 becomes 60.1 and fails against the 60.0
                // maximum.
                decimal coefficient = decimal.Parse(tempvalue.ToString((string)m_paramInfo[name][(int)InfoNo.VALUE_FORMAT]));
                if (coefficient < min || coefficient > max)
                {
                    rslt = EPCFactory.ResultCode.CHECK_NG;
                }
                // VALUE is the rounded number even on CHECK_NG; only an exception leaves the raw
                // text.
                val = coefficient.ToString();
            }
            catch
            {
                // Unparseable input becomes CHECK_NG instead of an exception, and MESSAGE still
                // carries the row's message.
                rslt = EPCFactory.ResultCode.CHECK_NG;
            }

            ret["RESULT"] = rslt;
            ret["MESSAGE"] = msg;
            ret["VALUE"] = val;

            return ret;
        }

    }
}
