// Stand-in for MyFileIO.Definition of the device maker's file library: the channel kinds the four
// device models measure (THX21 temperature/humidity, DPX21 differential pressure, KMX21 power,
// CTX21 current/power) and which of them each model offers as its main data.
using System.Data;
using System.Globalization;

namespace MyFileIO
{
    public static class Definition
    {
        /// <summary>Column of ChannelTypeInfo holding the channel kind's label.</summary>
        public const string CHANNEL_TYPE_LABEL = "CHANNEL_TYPE_LABEL";
        /// <summary>Column of ChannelTypeInfo holding the data type's label.</summary>
        public const string DATA_TYPE_LABEL = "DATA_TYPE_LABEL";
        /// <summary>Column of ChannelTypeInfo holding the unit.</summary>
        public const string UNIT = "UNIT";

        /// <summary>One row per channel kind (CHANNEL_TYPE_ID is the #CH:KIND of a device file).</summary>
        public static readonly DataTable ChannelTypeInfo = CreateChannelTypeInfo();

        /// <summary>One row per model (TYPE_ID is the #CH:TYPE_ID of a device file) and channel kind.</summary>
        public static readonly DataTable ModelChannelInfo = CreateModelChannelInfo();

        static DataTable CreateChannelTypeInfo()
        {
            var dt = new DataTable("ChannelTypeInfo");
            foreach (string c in new[] { "CHANNEL_TYPE_ID", "DATA_TYPE_ID", "DECIMAL_POINT", "SUMMARY_TYPE", "SENSOR_CHANNEL_NO",
                "IS_VIRTUAL", "IS_ENERGY", "DATA_TYPE_VIEW_ORDER", "IS_LOGARITHMIC", CHANNEL_TYPE_LABEL, DATA_TYPE_LABEL, UNIT })
            {
                dt.Columns.Add(c);
            }
            // Labels follow the UI culture the program picked before first use: ja, zh, else English.
            string lang = CultureInfo.CurrentUICulture.TwoLetterISOLanguageName;
            int l = lang == "ja" ? 0 : lang == "zh" ? 1 : 2;
            // id, data type, decimals, summary, sensor ch, virtual, energy, view order, log, labels (ja, zh, en), unit
            Add(dt, l, "INTEGRAL_POWER_CONSUMPTION", "1", "3", "INTEGRAL", "1", "0", "1", "1", "0", new[] { "積算電力量", "累计电量", "Energy" }, "kWh");
            Add(dt, l, "POWER", "2", "3", "INSTANT", "2", "0", "0", "2", "0", new[] { "電力", "功率", "Power" }, "kW");
            Add(dt, l, "CURRENT", "3", "2", "INSTANT", "3", "0", "0", "3", "0", new[] { "電流", "电流", "Current" }, "A");
            Add(dt, l, "TEMPERATURE", "4", "1", "INSTANT", "1", "0", "0", "4", "0", new[] { "温度", "温度", "Temperature" }, "℃");
            Add(dt, l, "HUMIDITY", "5", "1", "INSTANT", "2", "0", "0", "5", "0", new[] { "湿度", "湿度", "Humidity" }, "%RH");
            Add(dt, l, "DIFFERENTIAL_PRESSURE", "6", "1", "INSTANT", "1", "0", "0", "6", "0", new[] { "差圧", "差压", "Differential pressure" }, "Pa");
            return dt;
        }

        static void Add(DataTable dt, int l, string id, string dataType, string dec, string summary, string sensorCh,
            string isVirtual, string isEnergy, string order, string isLog, string[] labels, string unit)
        {
            dt.Rows.Add(id, dataType, dec, summary, sensorCh, isVirtual, isEnergy, order, isLog, labels[l], labels[l], unit);
        }

        static DataTable CreateModelChannelInfo()
        {
            var dt = new DataTable("ModelChannelInfo");
            dt.Columns.Add("TYPE_ID");
            dt.Columns.Add("CHANNEL_TYPE_ID");
            dt.Columns.Add("IS_MAINDATA");
            dt.Rows.Add("THX21", "TEMPERATURE", "1");
            dt.Rows.Add("THX21", "HUMIDITY", "1");
            dt.Rows.Add("DPX21", "DIFFERENTIAL_PRESSURE", "1");
            dt.Rows.Add("KMX21", "INTEGRAL_POWER_CONSUMPTION", "1");
            dt.Rows.Add("KMX21", "POWER", "0");
            dt.Rows.Add("CTX21", "INTEGRAL_POWER_CONSUMPTION", "1");
            dt.Rows.Add("CTX21", "POWER", "0");
            dt.Rows.Add("CTX21", "CURRENT", "0");
            return dt;
        }
    }
}
