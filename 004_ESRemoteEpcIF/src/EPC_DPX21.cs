/*
 * Converts the DPX21 model's settings between the raw integers exchanged through EPCIfCommand and
 * grid display values. A table gives each name its device parameter number, range, format, scale
 * factor and error message. Every entry follows one rule: ReadParam divides each raw value by its
 * coefficient, and WriteParam multiplies supplied values back and sends only known names.
 * CheckParam parses one edited cell, rounds it to the table format and checks its range.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ESRemoteEpcIF
{
    /// <summary>
    /// DPX21管理クラス
    /// </summary>
    public class EPC_DPX21 : IEpc
    {
        /// <summary>
        /// Parameter table in InfoNo order; the limits are strings that CheckParam parses.
        /// </summary>
        private Dictionary<string, object[]> m_paramInfo = new Dictionary<string, object[]>();
        /// <summary>
        /// Refilled by each ReadParam call and returned as the same object every time.
        /// </summary>
        private Dictionary<string, object> m_paramData = new Dictionary<string, object>();

        /// <summary>
        /// 構成情報の初期化
        /// </summary>
        public EPC_DPX21()
        {
            //                              パラメータNo, 最小値,   最大値    書式      係数  エラーメッセージ
            m_paramInfo["Measurement_Mode"] = new Object[] { (int)EPC_DPX21.ParamNo.MEASUREMENT_MODE, "0", "3", "G", 1, "" };
            m_paramInfo["Recording_Mode"] = new Object[]    { (int)EPC_DPX21.ParamNo.RECORDING_MODE, "0", "1", "G", 1, "" };
            m_paramInfo["Sleep_Screen_Display"] = new Object[] { (int)EPC_DPX21.ParamNo.SLEEP_SCREEN_DISPLAY, "0", "1", "G", 1, "" };
            m_paramInfo["Measurement_Cycle"] = new Object[] { (int)EPC_DPX21.ParamNo.MEASUREMENT_CYCLE, "0", "12", "G", 1, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_CYCLE_THX21 };
            m_paramInfo["Alarm_Hold"] = new Object[] { (int)EPC_DPX21.ParamNo.ALARM_HOLD, "0", "1", "G", 1, "" };
            // Coefficient 10 with F1: -12.5 is sent as -125, and the limits span -500.0 to 500.0.
            m_paramInfo["Alarm1_Upper_Limit"] = new Object[] { (int)EPC_DPX21.ParamNo.ALARM1_UPPER_LIMIT, "-500.0", "500.0", "F1", 10, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1 };
            m_paramInfo["Alarm1_Lower_Limit"] = new Object[] { (int)EPC_DPX21.ParamNo.ALARM1_LOWER_LIMIT, "-500.0", "500.0", "F1", 10, ESRemoteEpcIF.Properties.Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1 };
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
        public enum ParamNo : int
        {
            /// <summary>
            /// Values are the numbers passed to GetData and SetData; ACTION_MODE is not in the
            /// table, so these methods never touch it.
            /// </summary>
            ACTION_MODE         = 0x01,     /**< アクションモード　TP */
            MEASUREMENT_MODE    = 0x02,     /**< 動作モード　TS */
            RECORDING_MODE      = 0x03, /**< 記録モード　TS */
            SLEEP_SCREEN_DISPLAY    = 0x04,     /**< スリープ画面表示　TS */
            MEASUREMENT_CYCLE   = 0x05, /**< 記録間隔　TS */
            ALARM_HOLD          = 0x06, /**< アラームホールド　TS */
            ALARM1_UPPER_LIMIT  = 0x07,     /**< アラーム設定値１上限 　TS */
            ALARM1_LOWER_LIMIT  = 0x08, /**< アラーム設定値１下限　TS */
        };

        /// <summary>
        /// 制御対象パラメータの読み込み
        /// </summary>
        /// <param name="cmd">EPCIfCommandクラス</param>
        /// <returns>取得パラメータ</returns>
        public Dictionary<string, object> ReadParam(EPCIfCommand cmd)
        {
            int data;

            foreach (string name in m_paramInfo.Keys)
            {
                data = cmd.GetData((int)m_paramInfo[name][(int)InfoNo.PARAM_NO]);
                // Raw -125 with coefficient 10 reads as -12.5; coefficient 1 leaves whole numbers
                // unchanged.
                m_paramData[name] = (decimal)data / (int)m_paramInfo[name][(int)InfoNo.VALUE_COEFFICIENT];
            }
            return m_paramData;
        }

        /// <summary>
        /// 制御対象パラメータの書き込み
        /// </summary>
        /// <param name="cmd">EPCIfCommandクラス</param>
        /// <param name="dict">書き込みパラメータ</param>
        public void WriteParam(EPCIfCommand cmd, Dictionary<string, object> dict)
        {
            foreach (string name in dict.Keys)
            {
                // Names not in the table are skipped without error.
                if (m_paramInfo.ContainsKey(name))
                {
                    // Each value must be a boxed decimal; the int cast drops any fraction toward
                    // zero, so 12.34 * 10 is sent as 123.
                    cmd.SetData((int)m_paramInfo[name][(int)InfoNo.PARAM_NO],
                        (int)((decimal)dict[name] * (int)m_paramInfo[name][(int)InfoNo.VALUE_COEFFICIENT]));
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

            // Names outside the table get CHECK_NONE with empty message and value.
            if (!m_paramInfo.ContainsKey(name))
            {
                result["RESULT"] = EPCFactory.ResultCode.CHECK_NONE;
                result["MESSAGE"] = "";
                result["VALUE"] = "";
                return result;
            }
            EPCFactory.ResultCode resultDetail = EPCFactory.ResultCode.CHECK_OK;
            string errorMessage = (string)m_paramInfo[name][(int)InfoNo.MESSAGE];
            string ret = data;

            try
            {
                decimal min = Decimal.Parse((string)m_paramInfo[name][(int)InfoNo.VALUE_MIN]);
                decimal max = Decimal.Parse((string)m_paramInfo[name][(int)InfoNo.VALUE_MAX]);
                // Parsing, formatting with F1 or G and parsing again rounds to the table's
                // decimals, e.g. 12.34 becomes 12.3; non-numeric text throws and is caught below.
                decimal parse = Decimal.Parse(Decimal.Parse(data).ToString((string)m_paramInfo[name][(int)InfoNo.VALUE_FORMAT]));

                if (parse < min || parse > max)
                {
                    resultDetail = EPCFactory.ResultCode.CHECK_NG;
                }

                // VALUE carries the rounded number even when RESULT is NG for being out of range.
                ret = parse.ToString();
            }
            catch
            {
                // On a parse failure VALUE stays the raw input text.
                resultDetail = EPCFactory.ResultCode.CHECK_NG;
            }

            result["RESULT"] = resultDetail;
            result["MESSAGE"] = errorMessage;
            result["VALUE"] = ret;
            return result;
        }
    }
}
