/*
 * Builds three one-day .xdb files from the small KMX21 device file, breaks one by dropping its day
 * table, and merges all three with XDBMarge into XDBFileUtil.CurrentDB. The broken file must
 * appear in ErrFiles without the merge being cancelled. The two good days must arrive with the
 * same minute values they had in their own files.
 */
using System.Data.SQLite;
using System.IO;
using EnergyViewer.Common;
using Xunit;

namespace EnergyViewer.Tests
{
    public class MergeTests
    {
        /// <summary>
        /// Summarizes the device file into CurrentDB, then copies it out, since the next summary
        /// writes CurrentDB again.
        /// </summary>
        static string MakeXdb(string day, string name)
        {
            string dir = TestData.NewDir(name);
            SmallDevice.WriteKm(dir, day);
            TestData.Summarize(dir, null);
            string path = Path.Combine(dir, name + ".xdb");
            XDBFileUtil.CopyDB(XDBFileUtil.CurrentDB, path);
            return path;
        }

        [Fact]
        public void MergeHoldsBothFilesAndListsABrokenOneWithoutFailing()
        {
            string a = MakeXdb("2023/01/05", "merge-a");
            string b = MakeXdb("2023/01/06", "merge-b");
            // A file whose day table is gone while T_Tables still lists it.
            string broken = MakeXdb("2023/01/07", "merge-broken");
            using (var cnn = new SQLiteConnection("Data Source=" + broken))
            {
                cnn.Open();
                using (var cmd = cnn.CreateCommand())
                {
                    // S_ plus the day as yyyyMMdd is that day's value table, while T_Tables still
                    // names it.
                    cmd.CommandText = "drop table S_20230107";
                    cmd.ExecuteNonQuery();
                }
            }

            // The broken file sits between the good ones, so the merge has to continue past it.
            var m = new XDBMarge(new[] { a, broken, b });
            var pw = new ProgressWatcher("{0}", m.ProgressMaximumValue);
            m.StartMarge(pw);

            Assert.Equal(new[] { broken }, m.ErrFiles);
            Assert.True(m.ExistMargeRecord);
            Assert.False(pw.IsCanceled);
            string db = XDBFileUtil.CurrentDB;
            // Only the two good days are listed.
            Assert.Equal(new[] { "2023|01|05", "2023|01|06" },
                SmallDevice.Rows(db, "select distinct year, month, date from T_Tables order by 1, 2, 3"));
            // Two channels × two minutes = 4 rows, so the comparisons below are not of empty
            // lists.
            Assert.Equal(4, SmallDevice.Rows(a, string.Format(SmallDevice.Values, "20230105")).Count);
            Assert.Equal(SmallDevice.Rows(a, string.Format(SmallDevice.Values, "20230105")),
                SmallDevice.Rows(db, string.Format(SmallDevice.Values, "20230105")));
            Assert.Equal(SmallDevice.Rows(b, string.Format(SmallDevice.Values, "20230106")),
                SmallDevice.Rows(db, string.Format(SmallDevice.Values, "20230106")));
        }
    }
}
