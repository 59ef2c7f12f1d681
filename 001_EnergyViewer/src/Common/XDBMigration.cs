/*
 * Detects SQLite data files whose data_version is "1.0" and upgrades them to the current XDB
 * format. NeedForMigration only reads the version property. ConvertV1ToV2 copies the file to a
 * ".old" backup and to XDBFileUtil.WorkDB, converts the work copy, then copies it back over the
 * original. Inside one transaction the date tables, T_Channel and the year tables are altered in
 * that order, and the version and save_state properties are written last, so the original is
 * overwritten only after the commit succeeds.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using MyFileIO;

namespace EnergyViewer.Common
{
    /// <summary>
    /// Utility for XDB Format
    /// </summary>
    public static class XDBMigration
    {
        /// <summary>
        /// Returns true only when the stored data_version is exactly "1.0"; any other value returns
        /// false.
        /// </summary>
        public static bool NeedForMigration(string db)
        {
            using (SQLiteConnection cnn = new SQLiteConnection("Data Source=" + db))
            {
                cnn.Open();
                var version = XDBFileUtil.T_Property.GetValue(cnn, XDBFileUtil.T_Property.tags.data_version);
                if (version == "1.0") return true;
            }

            return false;
        }

        public static void ConvertV1ToV2(string db)
        {
            // The backup sits beside the original with its extension swapped, e.g. "data.xdb"
            // becomes "data.old".
            XDBFileUtil.CopyDB(db, Path.ChangeExtension(db, ".old"));
            try
            {
                // All changes are made on the WorkDB copy, so the original file stays untouched
                // until the final copy-back.
                XDBFileUtil.CopyDB(db, XDBFileUtil.WorkDB);
                XDBFileUtil.DeleteReadonly(XDBFileUtil.WorkDB);

                using (SQLiteConnection cnn = new SQLiteConnection("Data Source=" + XDBFileUtil.WorkDB))
                {
                    cnn.Open();
        
                    var version = XDBFileUtil.T_Property.GetValue(cnn, XDBFileUtil.T_Property.tags.data_version);
                    // Rechecks the version on the copy; for anything other than "1.0" the method
                    // returns and the copy is not written back.
                    if (version != "1.0") return;

                    // The T_Datatype table is created before the transaction opens.
                    XDBFileUtil.T_Datatype.Create(cnn);

                    using (SQLiteTransaction transaction = cnn.BeginTransaction())
                    {
                        convertDateTableToV2(cnn);
                        convertChannelTableToV2(cnn);
                        convertYearTableToV2(cnn);

                        // The new version is written inside the same transaction as the table
                        // changes, so the file is marked converted only if every conversion step
                        // commits.
                        XDBFileUtil.T_Property.Insert(cnn, XDBFileUtil.T_Property.tags.data_version, XDBFileUtil._XDB_VERSION);
                        XDBFileUtil.T_Property.Insert(cnn, XDBFileUtil.T_Property.tags.save_state, string.Empty);

                        transaction.Commit();
                    }
                }
                // Reached only when every step above succeeded; the converted copy replaces the
                // original file.
                XDBFileUtil.CopyDB(XDBFileUtil.WorkDB, db);

            }
            catch (System.Exception)
            {
                // On any failure the ".old" file is deleted and the exception is rethrown to the
                // caller.
                XDBFileUtil.DeleteDB(Path.ChangeExtension(db, ".old"));
                throw;
            }
        }

        /// <summary>
        /// Adds summary columns to each date table listed by T_Tables and seeds them so that the
        /// single stored value serves as its own statistics.
        /// </summary>
        private static void convertDateTableToV2(SQLiteConnection cnn)
        {
            DataTable t = XDBFileUtil.T_Tables.GetDateTableList(cnn);

            // For each row, ave, max, min and sum become value, count becomes 1, and detail_value
            // becomes a one-entry map; for value 12.5 it reads {"00.000":12.5}. The doubled braces
            // and quotes are escapes for string.Format and for the verbatim string.
            string sqlAlter = @"
ALTER TABLE S_{0} ADD ave REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD max REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD min REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD count REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD sum REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD detail_value TEXT  NOT NULL DEFAULT '';	
UPDATE S_{0} SET ave = value, max = value, min = value,  count = 1 , sum = value, detail_value = '{{""00.000"":' || value || '}}';
";
            using (var cmd = cnn.CreateCommand())
            {
                foreach (DataRow r in t.Rows)
                {
                    // The table name fills {0}, and the whole multi-statement script runs in one
                    // ExecuteNonQuery.
                    cmd.CommandText = string.Format(sqlAlter, r["tableName".ToString()]);
                    cmd.Prepare();
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Year tables get the same five summary columns as date tables, but no detail_value.
        /// </summary>
        private static void convertYearTableToV2(SQLiteConnection cnn)
        {
            DataTable t = XDBFileUtil.T_Tables.GetYearTableList(cnn);

            string sqlAlter = @"
ALTER TABLE S_{0} ADD ave REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD max REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD min REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD count REAL NOT NULL DEFAULT 0;
ALTER TABLE S_{0} ADD sum REAL NOT NULL DEFAULT 0;	
            ";
            using (var cmd = cnn.CreateCommand())
            {
                foreach (DataRow r in t.Rows)
                {
                    cmd.CommandText = string.Format(sqlAlter, r["tableName".ToString()]);
                    cmd.Prepare();
                    cmd.ExecuteNonQuery();
                }
            }
            // This runs after convertDateTableToV2 earlier in the same transaction, so each date
            // table passed to MakeYearSummary already carries the new columns.
            t = XDBFileUtil.T_Tables.GetDateTableList(cnn);
            using (var command = cnn.CreateCommand())
            {
                foreach (DataRow r in t.Rows)
                {
                    XDBFileUtil.S_Year.MakeYearSummary(command, r["tableName"].ToString());
                }
            }
        }

        /// <summary>
        /// Adds three T_Channel columns and fills them for each distinct channel_type using
        /// Constants.CHANNEL_TYPE_INFO_DT.
        /// </summary>
        private static void convertChannelTableToV2(SQLiteConnection cnn)
        {
            string sql = @"
ALTER TABLE T_Channel ADD data_type_id TEXT NOT NULL DEFAULT '';
ALTER TABLE T_Channel ADD summary_type TEXT NOT NULL DEFAULT '';
ALTER TABLE T_Channel ADD channel_id TEXT NOT NULL DEFAULT '';
";
            using (SQLiteCommand cmd = cnn.CreateCommand())
            {
                cmd.CommandText = string.Format(sql, Constants.SUMMARY_INTEGRAL);
                cmd.Prepare();
                cmd.ExecuteNonQuery();
            }

            using (SQLiteCommand cmdSelect = cnn.CreateCommand())
            {

                sql = @"
select distinct channel_type 
from T_Channel
";
                cmdSelect.CommandText = sql;
                using (SQLiteDataReader r = cmdSelect.ExecuteReader())
                using (SQLiteCommand cmd = cnn.CreateCommand())
                {
                    while (r.Read())
                    {
                        string channel_type = r["channel_type"].ToString();
                        // Quotes in the channel type are doubled to suit DataTable.Select filter
                        // syntax; datarows[0] is used below, so every stored channel_type needs a
                        // matching CHANNEL_TYPE_ID entry.
                        DataRow[] datarows = Constants.CHANNEL_TYPE_INFO_DT.Select(string.Format("CHANNEL_TYPE_ID = '{0}'", channel_type.Replace("'", "''")));

                        sql = @"
UPDATE T_Channel SET 
    data_type_id = @data_type_id,
    channel_user_label = @channel_user_label, 
    summary_type = @summary_type,
    channel_id = @channel_id
where channel_type = @channel_type
    ";
                        cmd.CommandText = sql;
                        cmd.Parameters.AddWithValue("@data_type_id", datarows[0]["DATA_TYPE_ID"].ToString());
                        cmd.Parameters.AddWithValue("@channel_user_label", datarows[0][Definition.CHANNEL_TYPE_LABEL].ToString());
                        // Every channel gets SUMMARY_INTEGRAL as its summary type, and its
                        // channel_user_label is overwritten with the label from the lookup table.
                        cmd.Parameters.AddWithValue("@summary_type", Constants.SUMMARY_INTEGRAL);
                        cmd.Parameters.AddWithValue("@channel_id", datarows[0]["SENSOR_CHANNEL_NO"].ToString());
                        cmd.Parameters.AddWithValue("@channel_type", channel_type);

                        cmd.Prepare();
                        cmd.ExecuteNonQuery();
                    }
                }

            }
        }
    }
}
