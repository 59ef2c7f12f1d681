// Stand-in for MyFileIO.EquoPfFileIF / EquoPfFileKeys of the device maker's file library: reads one
// device data file (plain CSV, layout in stubs/MyFileIO/README.md) into its header and data table.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using MyFileIO.Exceptions;

namespace MyFileIO
{
    public static class EquoPfFileKeys
    {
        /// <summary>IND: one device (COMPUTER_NAME) for all channels; MTR: one device (#CH:SERIAL) per channel.</summary>
        public enum EquoPfFileType { IND, MTR }
    }

    public class EquoPfFileIF
    {
        readonly Dictionary<string, object> _header = new Dictionary<string, object>();
        readonly DataTable _data = new DataTable();

        public EquoPfFileKeys.EquoPfFileType FileType { get; private set; }

        public EquoPfFileIF(string path)
        {
            string[] lines;
            try
            {
                lines = File.ReadAllLines(path);
            }
            catch (Exception ex)
            {
                throw new DataNotFoundException("cannot read " + path + ": " + ex.Message, ex);
            }
            if (lines.Length == 0 || !lines[0].StartsWith("FILE_TYPE,"))
            {
                throw new NotEquoFileException("not a device file: " + path);
            }
            EquoPfFileKeys.EquoPfFileType type;
            if (!Enum.TryParse(lines[0].Substring("FILE_TYPE,".Length).Trim(), out type))
            {
                throw new EquoFileFormatException("unknown FILE_TYPE: " + path);
            }
            FileType = type;

            // Header lines "KEY,value[,value...]" run up to the first line that starts with a digit (a date).
            var chLists = new Dictionary<string, List<string>>();
            int i = 1;
            for (; i < lines.Length && !(lines[i].Length > 0 && char.IsDigit(lines[i][0])); i++)
            {
                if (lines[i].Trim().Length == 0) continue;
                string[] f = lines[i].Split(',');
                if (f[0].StartsWith("#CH:"))
                    chLists[f[0]] = new List<string>(f).GetRange(1, f.Length - 1);
                else
                    _header[f[0]] = f.Length > 1 ? f[1] : string.Empty;
            }
            int n;
            if (!_header.ContainsKey("CHANNEL_NUM") || !int.TryParse(_header["CHANNEL_NUM"].ToString(), out n) || n < 0
                || !chLists.ContainsKey("#CH:KIND") || !chLists.ContainsKey("#CH:TYPE_ID")
                || (type == EquoPfFileKeys.EquoPfFileType.IND && !_header.ContainsKey("COMPUTER_NAME"))
                || (type == EquoPfFileKeys.EquoPfFileType.MTR && !chLists.ContainsKey("#CH:SERIAL")))
            {
                throw new EquoFileFormatException("header incomplete: " + path);
            }
            // Every #CH: line is kept as a list and also split into one "#CH<n>" dictionary per channel.
            for (int c = 1; c <= n; c++)
            {
                _header["#CH" + c] = new Dictionary<string, string>();
            }
            foreach (var kv in chLists)
            {
                if (kv.Value.Count != n) throw new EquoFileFormatException(kv.Key + " must hold " + n + " values: " + path);
                _header[kv.Key] = kv.Value;
                for (int c = 0; c < n; c++) ((Dictionary<string, string>)_header["#CH" + (c + 1)])[kv.Key] = kv.Value[c];
            }

            // Data lines: COLUMN1 date yyyy/MM/dd, COLUMN2 time HH:mm:ss.fff, COLUMN3 alarm, COLUMN4.. one value per channel.
            for (int c = 1; c <= n + 3; c++) _data.Columns.Add("COLUMN" + c);
            DateTime dummy;
            decimal value;
            for (; i < lines.Length; i++)
            {
                if (lines[i].Trim().Length == 0) continue;
                string[] f = lines[i].Split(',');
                bool ok = f.Length == n + 3
                    && DateTime.TryParseExact(f[0] + " " + f[1], "yyyy/MM/dd HH:mm:ss.fff", CultureInfo.InvariantCulture, DateTimeStyles.None, out dummy);
                for (int c = 3; ok && c < f.Length; c++)
                    ok = decimal.TryParse(f[c], NumberStyles.Float, CultureInfo.InvariantCulture, out value);
                if (!ok) throw new EquoFileFormatException(string.Format("bad data line {0}: {1}", i + 1, path));
                _data.Rows.Add(f);
            }
        }

        public Dictionary<string, object> GetHeader()
        {
            return _header;
        }

        public DataTable GetChannelData()
        {
            return _data;
        }
    }
}
