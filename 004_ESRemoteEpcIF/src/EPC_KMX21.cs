/*
 * Maps each named KMX setting to a device parameter number and converts values between the integer
 * the device holds and the decimal the settings grid shows. The constructor fills one info row per
 * setting. ReadParam walks those rows, fetching each integer through the command object and
 * dividing it by the row's factor, and WriteParam multiplies back for each supplied key that has a
 * row. CheckParam validates one edited grid cell: it rounds the text to the row's format and tests
 * the row's range. For the sensor count, measurement cycle and unit offset it also weighs the
 * value against other cells of the same grid row.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ESRemoteEpcIF.Properties;

namespace ESRemoteEpcIF
{
    /// <summary>
    /// KMXパラメータクラス
    /// </summary>
    public class EPC_KMX21 : IEpc
    {
        /// <summary>
        /// パラメータNo
        /// </summary>
        private enum ParamNo : int
        {

            /// <summary>
            /// 記録モード
            /// </summary>
            RECODING_MODE = 1,
            /// <summary>
            /// 子機数
            /// </summary>
            NO_OF_CONNECTED_POWER_SENSORS_MONITORS ,
            /// <summary>
            /// 記録周期
            /// </summary>
            MEASUREMENT_CYCLE,
            /// <summary>
            /// 積算リセット(n/a)
            /// </summary>
            INTEGRATION_RESET,
            /// <summary>
            /// CO2 排出抑制量目標値
            /// </summary>
            ALARM1_UPPER_LIMIT,
            /// <summary>
            /// CO2 変換効率
            /// </summary>
            FEE_CO2_EQUIVALENT,
            /// <summary>
            /// CO2 変換単位
            /// </summary>
            CONVERSION_UNIT,
            /// <summary>
            /// オフセット
            /// </summary>
            UNIT_NO_OFFSET = 8,
            /// <summary>
            /// 記録再開機能
            /// </summary>
            REC_RECOVERY_AT_STARTUP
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
        public EPC_KMX21()
        {          
            // Each row follows InfoNo order: parameter number, minimum and maximum as strings that
            // CheckParam parses, a numeric format string, an int scale factor, and the
            // out-of-range message (empty where none is set). The range and format apply to the
            // displayed decimal; the factor converts to and from the device integer.
            m_paramInfo["Recording_Mode"] = new object[] { (int)ParamNo.RECODING_MODE, "0", "1", "G", 1, "" };
            m_paramInfo["No_of_connected_Power_Sensors_Monitors"] = new object[] { (int)ParamNo.NO_OF_CONNECTED_POWER_SENSORS_MONITORS, "1", "32", "F0", 1, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_CHILD_UNIT };
            m_paramInfo["Measurement_Cycle"] = new object[] { (int)ParamNo.MEASUREMENT_CYCLE, "0", "6", "G" ,1, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_CYCLE_THX21};
            m_paramInfo["Integration_Reset"] = new object[] { (int)ParamNo.INTEGRATION_RESET, "0", "3", "G", 1, "" };
            m_paramInfo["Alarm1_Upper_Limit"] = new object[] { (int)ParamNo.ALARM1_UPPER_LIMIT , "0", "99999","F0",1,Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_ALARM1};
            // Factor 1000 with format F3 keeps three decimals: a displayed 12.345 is written as
            // 12345, and a read value of 12345 comes back as 12.345.
            m_paramInfo["Fee_CO2_equivalent"] = new object[] { (int)ParamNo.FEE_CO2_EQUIVALENT, "0", "99.999", "F3", 1000, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_CONVERSION_FACTOR };
            m_paramInfo["Conversion_Unit"] = new object[] { (int)ParamNo.CONVERSION_UNIT, "0", "5", "G", 1, "" };
            // CheckParam also uses this row's format to round the grid's offset cell when it
            // checks the sensor count against the offset.
            m_paramInfo["Unit_No_Offset"] = new object[] { (int)ParamNo.UNIT_NO_OFFSET, "1", "99", "F0", 1, Resources.MSG_FRMMAIN_SETGRID_OUTRANGE_UNIT_OFFSET };
            m_paramInfo["REC_Recovery_at_Startup"] = new object[] { (int)ParamNo.REC_RECOVERY_AT_STARTUP, "0", "1", "G", 1, "" };
        }

        /// <summary>
        /// パラメータを読み込む
        /// </summary>
        /// <param name="cmd">通信クラスインスタンス</param>
        public Dictionary<string, object> ReadParam(EPCIfCommand cmd)
        {
            int tmpData;
            // Makes one GetData call per row, in the dictionary's enumeration order; an exception
            // from the command object leaves m_paramData partly updated.
            foreach (string key in m_paramInfo.Keys)
            {
                tmpData = cmd.GetData((int)m_paramInfo[key][(int)InfoNo.PARAM_NO]);
                // The int is converted and divided as decimal, so no precision is lost: 12345 /
                // 1000 = 12.345, and a factor of 1 returns the integer unchanged as a decimal.
                m_paramData[key] = ((decimal)tmpData / (decimal)(int)m_paramInfo[key][(int)InfoNo.VALUE_COEFFICIENT]);
            }
            // Returns the instance's own dictionary, so the caller holds the same object that
            // later ReadParam calls overwrite in place.
            return m_paramData;
        }

        /// <summary>
        /// パラメータを書き込む
        /// </summary>
        /// <param name="cmd">通信クラスインスタンス</param>
        /// <param name="dict">パラメータ値</param>
        public void WriteParam(EPCIfCommand cmd, Dictionary<string, object> dict)
        {
            // Only keys of dict that have an info row are sent, and others are ignored; the
            // SetData calls follow dict's enumeration order.
            foreach (string key in dict.Keys)
            {
                if (m_paramInfo.ContainsKey(key))
                {
                    // dict[key] must hold a boxed decimal, because the cast is an unbox. The
                    // product is truncated toward zero to an int: 12.345 * 1000 = 12345.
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
            // The result always has RESULT, MESSAGE and VALUE keys. A name with no info row gets
            // CHECK_NONE with empty strings, so the caller can treat that column as unchecked.
            Dictionary<string, object> ret = new Dictionary<string, object>();

            if (!m_paramInfo.ContainsKey(name))
            {
                ret["RESULT"] = EPCFactory.ResultCode.CHECK_NONE;
                ret["MESSAGE"] = "";
                ret["VALUE"] = "";
                return ret;
            }

            EPCFactory.ResultCode rslt = EPCFactory.ResultCode.CHECK_OK;
            // The row's message is returned whatever the result, and the caller decides whether to
            // show it.
            string msg = (string)m_paramInfo[name][(int)InfoNo.MESSAGE];
            // If parsing fails below, VALUE keeps the text exactly as entered.
            string val = data;

            try
            {
                decimal minvalue = decimal.Parse((string)m_paramInfo[name][(int)InfoNo.VALUE_MIN]);
                decimal maxvalue = decimal.Parse((string)m_paramInfo[name][(int)InfoNo.VALUE_MAX]);
                decimal tempvalue = decimal.Parse(data);
                // Formats with the row's pattern and parses back, which normalises the entry
                // before the range test: with F0, 3.6 becomes 4; with F3, 1.23456 becomes 1.235;
                // with G, 0.5 stays 0.5.
                decimal coefficient = decimal.Parse(tempvalue.ToString((string)m_paramInfo[name][(int)InfoNo.VALUE_FORMAT]));
                // Both bounds are inclusive: for the sensor count, 1 and 32 pass while 0 and 33
                // fail.
                if (coefficient < minvalue || coefficient > maxvalue)
                {
                    rslt = EPCFactory.ResultCode.CHECK_NG;
                }
                else
                {
                    string tempDeviceValue = "";
                    // epcMode holds whichever related cell a case reads: the cycle's combo index,
                    // or the parsed count or offset.
                    decimal epcMode = 0;
                    switch ((int)m_paramInfo[name][(int)InfoNo.PARAM_NO])
                    {
                        case (int)ParamNo.NO_OF_CONNECTED_POWER_SENSORS_MONITORS :
                            // Scans every column of the grid that owns this row and reacts to the
                            // measurement cycle and unit offset columns, matched by
                            // DataPropertyName.
                            foreach (DataGridViewColumn item in deviceData.DataGridView.Columns)
                            {
                                if (item.DataPropertyName == "Measurement_Cycle")
                                {
                                    DataGridViewComboBoxColumn column = (DataGridViewComboBoxColumn)deviceData.DataGridView.Columns[item.Name];
                                    // The cycle cell's text is looked up in the combo column's
                                    // items, so epcMode is its zero-based index, or -1 when the
                                    // text is not among them. A null cell value throws and ends as
                                    // CHECK_NG in the catch.
                                    epcMode = column.Items.IndexOf(deviceData.Cells[item.Name].Value.ToString());
                                    // Sensor limit per cycle index: 0 allows 1, 1 allows 2, 2
                                    // allows 6, 3 allows 12 and 4 allows 24. Other indices add no
                                    // limit beyond the 1 to 32 range. For example, 8 sensors with
                                    // cycle index 2 fail because 8 > 6.
                                    switch ((int)epcMode)
                                    {
                                        case 0:
                                            if (coefficient > 1)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                        case 1:
                                            if (coefficient > 2)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                        case 2:
                                            if (coefficient > 6)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                        case 3:
                                            if (coefficient > 12)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                        case 4:
                                            if (coefficient > 24)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                    }
                                }
                                // オフセットとの合計確認
                                if (item.DataPropertyName == "Unit_No_Offset")
                                {
                                    tempDeviceValue = deviceData.Cells[item.Name].Value.ToString();
                                    // An empty offset cell skips the sum check, and the break
                                    // leaves the column loop at that point.
                                    if (tempDeviceValue == "")
                                        break;
                                    epcMode = decimal.Parse(decimal.Parse(tempDeviceValue).ToString((string)m_paramInfo["Unit_No_Offset"][(int)InfoNo.VALUE_FORMAT]));
                                    // Sensor count plus offset may be at most 100: count 32 with
                                    // offset 68 gives 100 and passes, while offset 69 gives 101
                                    // and fails.
                                    if ((coefficient + epcMode) > 100)
                                    {
                                        rslt = EPCFactory.ResultCode.CHECK_NG;
                                    }
                                }
                            }
                            break;
                        case (int)ParamNo.MEASUREMENT_CYCLE :
                            // 記録周期変更時
                            foreach (DataGridViewColumn item in deviceData.DataGridView.Columns)
                            {
                                // Applies the same cycle-to-count table from the other side: here
                                // the edited value is the cycle index, and the count comes from
                                // the row.
                                if (item.DataPropertyName == "No_of_connected_Power_Sensors_Monitors")
                                {
                                    tempDeviceValue = deviceData.Cells[item.Name].Value.ToString();
                                    if (tempDeviceValue == "")
                                        break;
                                    // The count cell is rounded with the sensor-count F0 format
                                    // before the comparison, so 5.4 becomes 5.
                                    epcMode = decimal.Parse(decimal.Parse(tempDeviceValue).ToString((string)m_paramInfo["No_of_connected_Power_Sensors_Monitors"][(int)InfoNo.VALUE_FORMAT]));
                                    // Example: changing the cycle to 1 while the row holds 3
                                    // sensors fails, because index 1 allows at most 2.
                                    switch ((int)coefficient)
                                    {
                                        case 0:
                                            if (epcMode > 1)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                        case 1:
                                            if (epcMode > 2)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                        case 2:
                                            if (epcMode > 6)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                        case 3:
                                            if (epcMode > 12)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                        case 4:
                                            if (epcMode > 24)
                                                rslt = EPCFactory.ResultCode.CHECK_NG;
                                            break;
                                    }
                                }
                            }
                            break;
                        // The same offset-sum check as in the sensor-count case, with the count
                        // taken from the row and the offset from the edited value.
                        case (int)ParamNo.UNIT_NO_OFFSET:
                            foreach (DataGridViewColumn item in deviceData.DataGridView.Columns)
                            {
                                if (item.DataPropertyName == "No_of_connected_Power_Sensors_Monitors")
                                {
                                    tempDeviceValue = deviceData.Cells[item.Name].Value.ToString();
                                    if (tempDeviceValue == "")
                                        break;
                                    epcMode = decimal.Parse(decimal.Parse(tempDeviceValue).ToString((string)m_paramInfo["No_of_connected_Power_Sensors_Monitors"][(int)InfoNo.VALUE_FORMAT]));
                                    if ((coefficient + epcMode) > 100)
                                    {
                                        rslt = EPCFactory.ResultCode.CHECK_NG;
                                    }
                                }
                            }
                            break;
                    }
                }
                // VALUE becomes the normalised number even when the range check failed, so the
                // rounded form is returned together with CHECK_NG.
                val = coefficient.ToString();
            }
            catch
            {
                // Any parse, cast or lookup exception is reported as CHECK_NG instead of being
                // thrown: non-numeric text, a null cell, or a cycle column that is not a combo
                // column.
                rslt = EPCFactory.ResultCode.CHECK_NG;
            }

            ret["RESULT"] = rslt;
            ret["MESSAGE"] = msg;
            ret["VALUE"] = val;

            return ret;
        }

    }
}
