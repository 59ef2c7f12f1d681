/*
 * SmallDevice writes tiny device CSVs whose per-minute results can be worked out by hand, and Rows
 * reads any query on an .xdb back as pipe-joined strings. SummaryTests summarizes a folder holding
 * one energy-and-power file and one temperature-and-humidity file into XDBFileUtil.CurrentDB. It
 * then checks the channel list, each minute's value and the recorded start and end.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using EnergyViewer.Common;
using Xunit;

namespace EnergyViewer.Tests
{
    /// <summary>Small device files with hand-checked minute values, and a look into the .xdb they become.</summary>
    internal static class SmallDevice
    {
        /// <summary>A KMX21 file (IND): energy counter and power, two minutes of one day.</summary>
        public static void WriteKm(string dir, string day)
        {
            // The 09:01:15 line's counter is skipped, but its power of 1.3 still counts. That
            // gives 09:01 an average of (1.3 + 1.3 + 1.1) / 3 = 1.233, and energy of 100.5 to
            // 101.25 = 0.75.
            File.WriteAllText(Path.Combine(dir, "km.csv"), string.Join("\n",
                "FILE_TYPE,IND", "COMPUTER_NAME,KM0001", "CHANNEL_NUM,2",
                "#CH:KIND,INTEGRAL_POWER_CONSUMPTION,POWER", "#CH:TYPE_ID,KMX21,KMX21", "#CH:CHILD_UNIT_NO,1,1",
                day + ",09:00:00.000,0,100.000,1.000",
                day + ",09:00:30.000,0,100.500,1.200",
                day + ",09:01:00.000,0,101.000,1.300",
                day + ",09:01:15.000,0,2147483647,1.300",
                day + ",09:01:30.000,0,101.250,1.100") + "\n");
        }

        /// <summary>A THX21 file (MTR): temperature and humidity of one sensor.</summary>
        public static void WriteTh(string dir, string day)
        {
            // Both readings fall in minute 10:00: temperature (20 + 21) / 2 = 20.5, humidity (40 +
            // 44) / 2 = 42.
            File.WriteAllText(Path.Combine(dir, "th.csv"), string.Join("\n",
                "FILE_TYPE,MTR", "CHANNEL_NUM,2",
                "#CH:KIND,TEMPERATURE,HUMIDITY", "#CH:TYPE_ID,THX21,THX21", "#CH:SERIAL,TH0001,TH0001",
                day + ",10:00:10.000,0,20.0,40.0",
                day + ",10:00:40.000,0,21.0,44.0") + "\n");
        }

        /// <summary>Each result row of <paramref name="sql"/> as its values joined by '|'.</summary>
        public static List<string> Rows(string db, string sql)
        {
            var rows = new List<string>();
            using (var cnn = new SQLiteConnection("Data Source=" + db))
            {
                cnn.Open();
                using (var cmd = cnn.CreateCommand())
                {
                    cmd.CommandText = sql;
                    using (var r = cmd.ExecuteReader())
                    {
                        // The invariant culture keeps '.' as the decimal point, so the joined
                        // strings match whatever the machine's locale.
                        while (r.Read())
                            rows.Add(string.Join("|", Enumerable.Range(0, r.FieldCount).Select(i => Convert.ToString(r.GetValue(i), CultureInfo.InvariantCulture))));
                    }
                }
            }
            return rows;
        }

        /// <summary>
        /// {0} is the day as yyyyMMdd; each day has its own S_ table.
        /// </summary>
        public const string Values = "select epc_place_id, place_id, channel_type, hour, minute, value from S_{0} order by epc_place_id, channel_type, hour, minute";
        /// <summary>
        /// Sorting tag descending puts start before end.
        /// </summary>
        public const string Period = "select tag, value from T_Property where tag in ('start', 'end') order by tag desc";
    }

    public class SummaryTests
    {
        [Fact]
        public void FolderOfDeviceFilesBecomesXdbWithItsChannelsPerMinute()
        {
            string dir = TestData.NewDir("summary");
            SmallDevice.WriteKm(dir, "2023/01/05");
            // Both files go in one folder for the same day, so a single summary takes both.
            SmallDevice.WriteTh(dir, "2023/01/05");

            ProgressWatcher pw = TestData.Summarize(dir, null);

            Assert.False(pw.IsCanceled);
            string db = XDBFileUtil.CurrentDB;
            // The KM file's channels use its COMPUTER_NAME, and the TH file's use its #CH:SERIAL
            // with place '-'.
            Assert.Equal(new[] { "KM0001|KM1|INTEGRAL_POWER_CONSUMPTION", "KM0001|KM1|POWER", "TH0001|-|HUMIDITY", "TH0001|-|TEMPERATURE" },
                SmallDevice.Rows(db, "select epc_place_id, place_id, channel_type from T_Channel order by 1, 3"));
            // kWh per minute sums the counter's increments (the 2147483647 line is invalid and skipped);
            // the other channels average their readings.
            Assert.Equal(new[]
            {
                "KM0001|KM1|INTEGRAL_POWER_CONSUMPTION|09|00|0.5",
                "KM0001|KM1|INTEGRAL_POWER_CONSUMPTION|09|01|0.75",
                "KM0001|KM1|POWER|09|00|1.1",
                "KM0001|KM1|POWER|09|01|1.233",
                "TH0001|-|HUMIDITY|10|00|42",
                "TH0001|-|TEMPERATURE|10|00|20.5",
            }, SmallDevice.Rows(db, string.Format(SmallDevice.Values, "20230105")));
            // Start is the first minute with data, 09:00, and end is the last, 10:00.
            Assert.Equal(new[] { "start|2023/01/05 09:00", "end|2023/01/05 10:00" }, SmallDevice.Rows(db, SmallDevice.Period));
        }
    }
}
