/*
 * Defines a fixed set of severity levels and indexes them by rank and by name. Each level has a
 * numeric rank, a Name and an alternate ClassicName label. The static constructor fills both
 * dictionaries from the static instances, so lookups find only these ten levels. A higher rank
 * means more severe, and a logger writes a message when its rank is at or above the logger's
 * current level.
 */
using System.Collections.Generic;

namespace Util
{
	public class LogLevel
	{
		public static LogLevel Performance = new LogLevel(10, "Performance", "Performance");
		public static LogLevel DebugSQL = new LogLevel(20, "DebugSQL", "CheckSql");
		public static LogLevel DebugDetail = new LogLevel(30, "DebugDetail", "Check");
		public static LogLevel Debug = new LogLevel(40, "Debug", "CheckMethod");
		public static LogLevel Detail = new LogLevel(50, "Detail", "Info2");
		public static LogLevel TrackingInfo = new LogLevel(60, "TrackingInfo", "TrackingInfo");
		public static LogLevel Info = new LogLevel(70, "Info", "Info");
		public static LogLevel Error = new LogLevel(80, "Error", "Err");
		public static LogLevel FatalError = new LogLevel(90, "FatalError", "FatalErr");
		/// <summary>
		/// int.MaxValue keeps this level at or above every threshold, so messages at Always pass
		/// any logger's level filter.
		/// </summary>
		public static LogLevel Always = new LogLevel(int.MaxValue, "Always", "");
		public int Level;
		public string Name;
		public string ClassicName;

		private static Dictionary<int, LogLevel> level2log = new Dictionary<int, LogLevel>();
		private static Dictionary<string, LogLevel> name2log = new Dictionary<string, LogLevel>();

		static LogLevel()
		{
			level2log.Add(Performance.Level, Performance);
			level2log.Add(DebugSQL.Level, DebugSQL);
			level2log.Add(DebugDetail.Level, DebugDetail);
			level2log.Add(Debug.Level, Debug);
			level2log.Add(Detail.Level, Detail);
			level2log.Add(TrackingInfo.Level, TrackingInfo);
			level2log.Add(Info.Level, Info);
			level2log.Add(Error.Level, Error);
			level2log.Add(FatalError.Level, FatalError);
			level2log.Add(Always.Level, Always);

			name2log.Add(Performance.Name, Performance);
			name2log.Add(DebugSQL.Name, DebugSQL);
			name2log.Add(DebugDetail.Name, DebugDetail);
			name2log.Add(Debug.Name, Debug);
			name2log.Add(Detail.Name, Detail);
			name2log.Add(TrackingInfo.Name, TrackingInfo);
			name2log.Add(Info.Name, Info);
			name2log.Add(Error.Name, Error);
			name2log.Add(FatalError.Name, FatalError);
			name2log.Add(Always.Name, Always);
		}

		/// <summary>
		/// Throws KeyNotFoundException for a rank that is not one of the ten registered ones, e.g.
		/// 45; GetByName likewise needs an exact, case-sensitive name.
		/// </summary>
		public static LogLevel GetByLevel(int level)
		{
			return level2log[level];
		}

		public static LogLevel GetByName(string name)
		{
			return name2log[name];
		}

		public LogLevel(int level, string name, string classicname) 
		{
			this.Level = level;
			this.Name = name;
			this.ClassicName = classicname;
		}
	}
}
