/*
 * Converts the CTX21 model's settings between the raw integers exchanged through EPCIfCommand and
 * the values shown in a grid. One table gives each parameter name its device number, range,
 * format, scale factor and error message. ReadParam fetches and converts every table entry, and
 * WriteParam converts supplied values back and sends only names found in the table. CheckParam
 * validates and normalizes one edited cell. Most entries are scaled numbers; a few are shifted by
 * one, held as seconds, or packed as hour and minute bytes, and each method handles those in
 * matching switch branches.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ESRemoteEpcIF
{
    /// <summary>
    /// CTX21管理クラス
    /// </summary>
    public class EPC_CTX21 : IEpc
    {
        /// <summary>
        /// Parameter table keyed by display name; each array follows the InfoNo order, limits are
        /// strings parsed in CheckParam, and the int coefficient divides raw values on read and
        /// multiplies them on write.
        /// </summary>
        private Dictionary<string, object[]> m_paramInfo = new Dictionary<string, object[]>();
        /// <summary>
        /// Filled by ReadParam and returned as the same object on every call, so an earlier result
        /// changes when ReadParam runs again.
        /// </summary>
        private Dictionary<string, object> m_paramData = new Dictionary<string, object>();

        /// <summary>
        /// 構成情報の初期化
        /// </summary>
        public EPC_CTX21()
        {
            //                              パラメータNo, 最小値,   最大値    書式      係数  エラーメッセージ
            m_paramInfo["Recording_Mode"] = new Object[] { (int)EPC_CTX21.ParamNo.RECORDING_MODE, "0", "1", "G", 1, "" };
            m_paramInfo["Measurement_Cycle"] = new Object[] { (int)EPC_CTX21.ParamNo.MEASUREMENT_CYCLE, "0", "6", "G", 1, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_CYCLE_THX21 };
            m_paramInfo["Integration_Reset"] = new Object[] { (int)EPC_CTX21.ParamNo.INTEGRATION_RESET, "0", "3", "G", 1, "" };
            m_paramInfo["Applicable_Circuit"] = new Object[] { (int)EPC_CTX21.ParamNo.APPLICABLE_CIRCUIT, "0", "3", "G", 1, "" };
            m_paramInfo["Dedicated_CT_Type"] = new Object[] { (int)EPC_CTX21.ParamNo.DEDICATED_CT_TYPE, "0", "3", "G", 1, "" };
            m_paramInfo["No_of_channels_used"] = new Object[] { (int)EPC_CTX21.ParamNo.NO_OF_CHANNELS_USED, "0", "2", "G", 1, "" };
            // Coefficient 10 with format F1 keeps one decimal: 100.5 is sent as 1005, and a raw
            // 1005 reads back as 100.5.
            m_paramInfo["Measurement_Target_Voltage"] = new Object[] { (int)EPC_CTX21.ParamNo.MEASUREMENT_TARGET_VOLTAGE, "1.0", "9999.9", "F1", 10, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_TARGET_VOLTAGE };
            m_paramInfo["Power_Factor"] = new Object[] { (int)EPC_CTX21.ParamNo.POWER_FACTOR, "0.01", "1.00", "F2", 100, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_POWER_FACTOR };
            m_paramInfo["Frequency"] = new Object[] { (int)EPC_CTX21.ParamNo.FREQUENCY, "0", "1", "G", 1, "" };
            m_paramInfo["Rated_Primary_Side_Current_Value"] = new Object[] { (int)EPC_CTX21.ParamNo.RATED_PRIMARY_SIDE_CURRENT_VALUE, "5", "9999", "F0", 1, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_RATING_PRIMARY_CURRENT };
            m_paramInfo["Low_Cut_Current_Ratio"] = new Object[] { (int)EPC_CTX21.ParamNo.LOW_CUT_CURRRNT_RATIO, "0.1", "19.9", "F1", 10, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_LOWCUT_CURRENT_RATE };
            m_paramInfo["Measurement_Range"] = new Object[] { (int)EPC_CTX21.ParamNo.MEASUREMENT_RANGE, "0", "2", "G", 1, "" };
            // Three decimals with coefficient 1000: 0.555 is sent as 555.
            m_paramInfo["Fee_CO2_equivalent"] = new Object[] { (int)EPC_CTX21.ParamNo.FEE_CO2_EQUIVALENT, "0.000", "99.999", "F3", 1000, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_CONVERSION_FACTOR };
            m_paramInfo["Conversion_Unit"] = new Object[] { (int)EPC_CTX21.ParamNo.CONVERSION_UNIT, "0", "5", "G", 1, "" };
            m_paramInfo["Alarm1_Upper_Limit"] = new Object[] { (int)EPC_CTX21.ParamNo.ALARM1_UPPER_LIMIT, "0", "99999.999", "F3", 1000, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1 };
            m_paramInfo["Start_Trigger"] = new Object[] { (int)EPC_CTX21.ParamNo.START_TRIGGER, "0", "1", "G", 1, "" };
            // Time entries have an empty format and their coefficient is not used; CheckParam
            // compares them as times of day, while ReadParam and WriteParam pack them as hour and
            // minute bytes.
            m_paramInfo["Start_Time"] = new Object[] { (int) EPC_CTX21.ParamNo.START_TIME, "00:00", "23:59", "", 1, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_START_TIMER_TIME };
            m_paramInfo["End_Trigger"] = new Object[] { (int)EPC_CTX21.ParamNo.END_TRIGGER, "0", "2", "G", 1, "" };
            m_paramInfo["End_Time"] = new Object[] { (int) EPC_CTX21.ParamNo.END_TIME, "00:00", "23:59", "", 1, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_END_TIMER_TIME };
            // Limits here are in seconds, while the displayed value is minutes and seconds written
            // as m.ss.
            m_paramInfo["Elapsed_Time"] = new Object[] { (int)EPC_CTX21.ParamNo.ELAPSED_TIME, "5", "59999", "G", 1, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_END_TIMER_SPAN};
            m_paramInfo["REC_Recovery_at_Startup"] = new Object[] { (int)EPC_CTX21.ParamNo.REC_RECOVERY_AT_STARTUP, "0", "1", "G", 1, "" };
        }

        /// <summary>
        /// 構成情報パラメータ値格納位置Enum
        /// </summary>
        private enum InfoNo : int
        {
            PARAM_NO = 0,               /**< パラメータ番号 */
            VALUE_MIN = 1,              /**< 最小値 */
            VALUE_MAX = 2,              /**< 最大値 */
            VALUE_FORMAT = 3,           /**< 表示フォーマット */
            VALUE_COEFFICIENT = 4,      /**< 実数化係数 */
            MESSAGE = 5,                /**< エラー時メッセージ */
        }

        //  パラメータレベル名称：READ/WRITE
        //  T = 取得
        //  S = 設定
        //  P = 実行
        //  TS = 取得と設定


        /// <summary>
        /// 制御対象パラメータ番号
        /// </summary>
        private enum ParamNo : int
        {
            /// <summary>
            /// Values are the parameter numbers passed to GetData and SetData; ACTION_MODE has no
            /// table entry, so none of this class's methods reads or writes it.
            /// </summary>
            ACTION_MODE                     = 0x01,     /**< アクションモード　TP */
            RECORDING_MODE                  = 0x02,     /**< 記録モード　T */
            MEASUREMENT_CYCLE               = 0x03, /**< 記録間隔　T */
            INTEGRATION_RESET               = 0x04, /**< 積算リセット　T */
            APPLICABLE_CIRCUIT              = 0x05, /**< 適用回路　T */
            DEDICATED_CT_TYPE               = 0x06, /**< 専用CT種類 　T */
            NO_OF_CHANNELS_USED             = 0x07, /**< 使用チャンネル数　T */
            MEASUREMENT_TARGET_VOLTAGE      = 0x08, /**< 計測対象電圧　T */
            POWER_FACTOR                    = 0x09, /**< 力率　T */
            FREQUENCY                       = 0x0A, /**< 周波数　T */
            RATED_PRIMARY_SIDE_CURRENT_VALUE    = 0x0B, /**<　定格一次側電流値　T */
            LOW_CUT_CURRRNT_RATIO           = 0x0C, /**< 微小電流カット比　T */
            MEASUREMENT_RANGE               = 0x0D, /**< 測定レンジ　T */
            FEE_CO2_EQUIVALENT              = 0x0E,     /**< CO2排出係数　T */
            CONVERSION_UNIT                 = 0x0F,     /**< 換算単位表記　T */
            ALARM1_UPPER_LIMIT              = 0x14,      /**< 上限アラーム設定値１　T */
            START_TRIGGER                   = 0x15, /**< スタートトリガー　T */
            START_TIME                      = 0x16,     /**< スタート日時・時間　T */
            END_TRIGGER                     = 0x17, /**< エンドトリガー　T */
            END_TIME                        = 0x18,     /**< エンド終了設定日時　T */
            ELAPSED_TIME                    = 0x19, /**< 経過時間　T */
            REC_RECOVERY_AT_STARTUP         = 0x1D,     /**< 起動時記録回復動作　T */
        };


        /// <summary>
        /// 制御対象パラメータの読み込み
        /// </summary>
        /// <param name="cmd">EPCIfCommandクラス</param>
        /// <returns>取得パラメータ</returns>
        public Dictionary<string, object> ReadParam(EPCIfCommand cmd)
        {
            int data;

            // Walks the whole table, so one call issues a GetData for every listed parameter.
            foreach (string name in m_paramInfo.Keys)
            {
                data = cmd.GetData((int)m_paramInfo[name][(int)InfoNo.PARAM_NO]);

                switch ((int)m_paramInfo[name][(int)InfoNo.PARAM_NO])
                {
                    case (int)ParamNo.MEASUREMENT_RANGE:
                    case (int)ParamNo.APPLICABLE_CIRCUIT:
                    case (int)ParamNo.NO_OF_CHANNELS_USED:
                        // The device value is one higher than the displayed one, so a raw 1
                        // becomes 0; subtracting 1M yields a decimal like the default branch.
                        m_paramData[name] = data - 1M;
                        break;

                    case (int)ParamNo.ELAPSED_TIME:
                        // Raw value is seconds: 3725 becomes 1 h 2 min 5 s and is shown as 62.05,
                        // total minutes then two-digit seconds.
                        TimeSpan ts = new TimeSpan(0, 0, data);
                        data = ts.Hours * 60 + ts.Minutes;
                        m_paramData[name] = "" + data + "." + ts.Seconds.ToString("D2");
                        break;

                    case (int)ParamNo.START_TIME:
                    case (int)ParamNo.END_TIME:
                        {
                            // High byte holds the hour and low byte the minute: 0x0A1E gives
                            // 10:30.
                            int hours = (data & 0xFF00) >> 8;
                            int minutes = (data & 0x00FF);
                            DateTime dt = DateTime.Today;
                            // Today's date only carries the hour and minute for HH:mm formatting;
                            // an hour above 23 or a minute above 59 makes this constructor throw.
                            dt = new DateTime(dt.Year, DateTime.Today.Month, DateTime.Today.Day, hours, minutes, 0, 0);
                            m_paramData[name] = dt.ToString("HH:mm");
                        }
                        break;
                    default:
                        // Scales by the table coefficient: Power_Factor raw 85 divided by 100
                        // gives 0.85, and coefficient 1 leaves the value unchanged.
                        m_paramData[name] = (decimal) data / (int) m_paramInfo[name][(int)InfoNo.VALUE_COEFFICIENT];
                        break;
                }
            }
            // Returns the shared m_paramData field itself.
            return m_paramData;
        }

        /// <summary>
        /// 制御対象パラメータの書き込み
        /// </summary>
        /// <param name="cmd">EPCIfCommandクラス</param>
        /// <param name="dict">書き込みパラメータ</param>
        public void WriteParam(EPCIfCommand cmd, Dictionary<string, object> dict)
        {
            DateTime dt;
            int data;

            // Names missing from the table are skipped without error; each known name leads to one
            // SetData call.
            foreach (string name in dict.Keys)
            {
                if (m_paramInfo.ContainsKey(name))
                {
                    data = 0;
                    switch ((int)m_paramInfo[name][(int) InfoNo.PARAM_NO])
                    {
                        case (int) ParamNo.MEASUREMENT_RANGE:
                        case (int) ParamNo.APPLICABLE_CIRCUIT:
                        case (int) ParamNo.NO_OF_CHANNELS_USED:
                            // Reverses the read shift, so display 0 is sent as 1; the value must
                            // be a boxed decimal, since unboxing to decimal fails for other types.
                            data = (int) ((decimal)dict[name] + 1);
                            break;

                        case (int) ParamNo.ELAPSED_TIME:
                            // Expects minutes.seconds text: 62.05 splits into 62 and 5 and gives
                            // 3725 seconds. The part after the point counts whole seconds, so 62.5
                            // means 5 seconds, and text without a point leaves mmss[1] out of
                            // range.
                            string[] mmss = dict[name].ToString().Split('.');
                            TimeSpan ts = new TimeSpan(0, Int32.Parse(mmss[0]), Int32.Parse(mmss[1]));
                            data = (int)ts.TotalSeconds;
                            break;

                        case (int)ParamNo.START_TIME:
                        case (int)ParamNo.END_TIME:
                            // The value must be a string; 10:30 packs as (10 << 8) + 30 = 2590,
                            // which is 0x0A1E.
                            dt = DateTime.Parse((string)dict[name]);
                            data = (((int)dt.Hour) << 8) + ((int)dt.Minute);
                            break;

                        default:
                            // Multiplies by the coefficient, and the int cast drops any remaining
                            // fraction toward zero: 0.85 * 100 gives 85, 12.34 * 10 gives 123.
                            data = (int) ((decimal)dict[name] * (int) m_paramInfo[name][(int) InfoNo.VALUE_COEFFICIENT]);
                            break;
                    }
                    // Sent under the table's parameter number once the branch has converted the
                    // value.
                    cmd.SetData((int)m_paramInfo[name][(int)InfoNo.PARAM_NO], data);
                }
            }
        }


        /// <summary>
        /// 入力チェック
        /// </summary>
        /// <param name="name">パラメータ名</param>
        /// <param name="data">パラメータ値</param>
        /// <param name="deviceData">データグリッドビューのデータ行</param>
        /// <returns>チェック結果</returns>
        public Dictionary<string, object> CheckParam(string name, string data, DataGridViewRow deviceData)
        {
            Dictionary<string, object> result = new Dictionary<string, object>();

            // Names outside the table return CHECK_NONE with empty message and value, so callers
            // can tell them apart from a failed check.
            if (!m_paramInfo.ContainsKey(name))
            {
                result["RESULT"] = EPCFactory.ResultCode.CHECK_NONE;
                result["MESSAGE"] = "";
                result["VALUE"] = "";
                return result;
            }
            EPCFactory.ResultCode resultDetail = EPCFactory.ResultCode.CHECK_OK;
            // The table's message is returned even when the check passes, so callers must look at
            // RESULT; entries without a message give an empty string.
            string errorMessage = (string)m_paramInfo[name][(int)InfoNo.MESSAGE];
            // The raw input is what is returned whenever an exception cuts the switch short.
            string ret = data;

            try
            {
                Object min, max, dataParsed;
                DateTime dt;

                Object value = data;
                TimeSpan timespan;
                decimal number;
                string[] mmss;
                switch ((int) m_paramInfo[name][(int) InfoNo.PARAM_NO])
                {
                    case (int) ParamNo.ELAPSED_TIME:
                        min = Decimal.Parse((string) m_paramInfo[name][(int) InfoNo.VALUE_MIN]);
                        max = Decimal.Parse((string) m_paramInfo[name][(int) InfoNo.VALUE_MAX]);
                        // TryParse requires plain numeric text before it is read as seconds or as
                        // minutes.seconds.
                        if (!Decimal.TryParse(data, out number))
                        {
                            resultDetail = EPCFactory.ResultCode.CHECK_NG;
                        }
                        else
                        {
                            // With a point the parts are minutes and seconds, so 1.30 is 90
                            // seconds; seconds above 59 roll over, so 0.90 is also 90 seconds.
                            if (data.Contains("."))
                            {
                                mmss = data.Split('.');
                                timespan = new TimeSpan(0, Int32.Parse(mmss[0]), Int32.Parse(mmss[1]));
                            }
                            else
                            {
                                // Without a point the whole number is seconds: 100 becomes 1 min
                                // 40 s.
                                timespan = new TimeSpan(0, 0, Int32.Parse(data));
                            }
                            // The range is checked in seconds, 5 to 59999 from the table.
                            if ((decimal) ((double) timespan.TotalSeconds) < (decimal) min ||
                                (decimal) ((double) timespan.TotalSeconds) > (decimal) max)
                            {
                                resultDetail = EPCFactory.ResultCode.CHECK_NG;
                            }
                            else
                            {
                                // Normalized back to minutes.seconds: 100 is shown as 1.40 and
                                // 0.90 as 1.30. Out-of-range input leaves value as the raw text.
                                int hour = timespan.Hours * 60 + timespan.Minutes;
                                value = hour.ToString() + "." + timespan.Seconds.ToString("D2");
                            }
                        }
                        break;

                    case (int) ParamNo.START_TIME:
                        // A time-only string parses to today's date at that time, so bounds and
                        // input compare as times of day; input carrying another date, or seconds
                        // past 23:59:00, falls outside.
                        min = DateTime.Parse((string) m_paramInfo[name][(int) InfoNo.VALUE_MIN]);
                        max = DateTime.Parse((string) m_paramInfo[name][(int) InfoNo.VALUE_MAX]);
                        if (!DateTime.TryParse(data, out dt))
                        {
                            resultDetail = EPCFactory.ResultCode.CHECK_NG;
                        }
                        else if (dt < (DateTime) min || dt > (DateTime) max)
                        {
                            resultDetail = EPCFactory.ResultCode.CHECK_NG;
                        }
                        else
                        {
                            // Normalizes the text to HH:mm, e.g. 9:05 becomes 09:05.
                            value = dt.ToString("HH:mm");
                        }
                        break;

                    case (int) ParamNo.END_TIME:
                        min = DateTime.Parse((string) m_paramInfo[name][(int) InfoNo.VALUE_MIN]);
                        max = DateTime.Parse((string) m_paramInfo[name][(int) InfoNo.VALUE_MAX]);
                        // Same check as START_TIME, against the same 00:00 to 23:59 bounds.
                        if (!DateTime.TryParse(data, out dt))
                        {
                            resultDetail = EPCFactory.ResultCode.CHECK_NG;
                        }
                        else if (dt < (DateTime) min || dt > (DateTime) max)
                        {
                            resultDetail = EPCFactory.ResultCode.CHECK_NG;
                        }
                        else
                        {
                            value = dt.ToString("HH:mm");
                        }
                        break;
                    default:
                        min = Decimal.Parse((string) m_paramInfo[name][(int) InfoNo.VALUE_MIN]);
                        max = Decimal.Parse((string) m_paramInfo[name][(int) InfoNo.VALUE_MAX]);
                        // Round-trips the number through the table format to fix its decimals:
                        // with F2, 0.8512 becomes 0.85 before the range check, while G keeps all
                        // digits. Non-numeric text throws here and is caught below.
                        dataParsed = Decimal.Parse(Decimal.Parse(data).ToString(
                            (string) m_paramInfo[name][(int) InfoNo.VALUE_FORMAT]));
                        value = dataParsed;
                        // Out-of-range values still go back in VALUE in their rounded form; only
                        // RESULT marks the failure.
                        if ((decimal) dataParsed < (decimal) min || (decimal) dataParsed > (decimal) max)
                        {
                            resultDetail = EPCFactory.ResultCode.CHECK_NG;
                        }
                        break;
                }
                ret = value.ToString();
            }
            catch
            {
                // Any parse or conversion failure, including bad minutes.seconds parts, is
                // reported as NG with VALUE left as the raw input.
                resultDetail = EPCFactory.ResultCode.CHECK_NG;
            }

            // Keys match the EPCFactory RESULT, MESSAGE and VALUE constants.
            result["RESULT"] = resultDetail;
            result["MESSAGE"] = errorMessage;
            result["VALUE"] = ret;
            return result;
        }
    }
}
