/*
 * Writes application logs through three shared Logger instances. ForDebug writes formatted text
 * lines to the console and a daily file, ForAccess writes XML elements holding serialized
 * dictionaries to a daily file, and ForEvent sends text to the Windows event log. Settings come
 * from QBParameter.Globals under keys such as Log.<name>.LogLevel. Initialize opens the first file
 * through NewLog, and each later file write calls NewLog again when the date-based file name
 * differs from prevFileName. Writes on one instance are serialized by locking on that instance.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Text;
using System.Xml;
using System.Diagnostics;

namespace Util
{
	public class Logger
	{
		public const bool DefaultLogToConsole = true;
		public const bool DefaultLogToFile = true;
		public const string DefaultLogPostfix = "yyyyMMdd";
		public const string DefaultLogExtension = ".log";
		public const int DefaultLogPeriod = 100;
		public const string DefaultLogLevel = "Info";
		public const string DefaultLogTimeFormat = "yyyy/MM/dd HH:mm:ss.fff";
		public const string DefaultSystemVersion = "unknown";
		public const bool DefaultLogClassicLevel = false; 
		public const bool DefaultDoesDisplayMemorySize = false;

		public const int MinLogPeriod = 1;
		public const int MaxLogPeriod = 1200;

		public static Logger ForDebug = new Logger(LogType.File, "ForDebug");
		public static Logger ForAccess = new Logger(LogType.File, "ForAccess");
		public static Logger ForEvent = new Logger(LogType.Event, "ForEvent");

		public LogType Type;
		public LogLevel CurrentLevel = LogLevel.GetByName(DefaultLogLevel);

		private string name;
		private string logPrefix;
		public string LogPrefix 
		{
			get { return logPrefix; }
			// Stores the absolute form and creates its parent directory so files named from it can
			// be opened; the prefix is a file-name stem, not a folder.
			set 
			{
				logPrefix = Path.GetFullPath(value);
				if (!Directory.Exists(Path.GetDirectoryName(logPrefix)))
				{
					Directory.CreateDirectory(Path.GetDirectoryName(logPrefix));
				}
			}
		}
		private int logPeriod = DefaultLogPeriod;
		public int LogPeriod
		{
			get { return logPeriod; }
			// Clamps to 1..1200 days of retention: a configured 0 becomes 1 and 5000 becomes 1200.
			set
			{
				if (value > MaxLogPeriod)
				{
					this.logPeriod = MaxLogPeriod;
					return;
				}
				if (value < MinLogPeriod)
				{
					this.logPeriod = MinLogPeriod;
					return;
				}
				this.logPeriod = value;
			}
		}

		private static string GetDefaultPath()
		{
			return Path.Combine(Application.StartupPath, "log");
		}

		/// <summary>
		/// These initializers read Globals when the Logger is built, which for the static loggers
		/// is first use of the class; of these four, only TimeFormat is read again later, by
		/// Initialize.
		/// </summary>
		public string LogPostfix = QBParameter.Globals.GetString("Log.Postfix", DefaultLogPostfix);
		public string LogExtention = QBParameter.Globals.GetString("Log.Extention", DefaultLogExtension);
		public bool ClassicLevel = QBParameter.Globals.GetBool("Log.ClassicLevel", DefaultLogClassicLevel);
		public string TimeFormat = QBParameter.Globals.GetString("Log.TimeFormat", DefaultLogTimeFormat);
		private string prevFileName = "";
		private string version = DefaultSystemVersion;
		private StreamWriter logWriter;
		private bool doesDisplayMemorySize = DefaultDoesDisplayMemorySize;
		private XmlTextWriter xmlWriter;
		private QBSerializer serializer;
		/// <summary>
		/// Shared by both InitializeAll overloads, so only the first call of either has any effect.
		/// </summary>
		private static bool initialized = false;

		public Logger(LogType type, string name) 
		{
			this.Type = type;
			this.name = name;
			this.logPrefix = Path.Combine(GetDefaultPath(), name);
		}

		public static void InitializeAll()
		{
			if (! initialized) 
			{
				initialized = true;
				ForDebug.Initialize();
				ForAccess.Initialize();
				ForEvent.Initialize();
			}
		}

		public static void InitializeAll(string startuppath)
		{
			if (! initialized)
			{
				initialized = true;
				ForDebug.Initialize(startuppath);
				ForAccess.Initialize(startuppath);
				ForEvent.Initialize(startuppath);
			}
		}

		public void Initialize(string startuppath)
		{
			// Unlike Initialize(), this overload also reads the memory-size flag, from the
			// ForDebug key for every logger, and joins startuppath and the configured File value
			// by plain concatenation with no separator added.
			CurrentLevel = LogLevel.GetByName(QBParameter.Globals.GetString("Log." + name + ".LogLevel", DefaultLogLevel));
			doesDisplayMemorySize = QBParameter.Globals.GetBool("Log.ForDebug.DoesDispMemorySize", DefaultDoesDisplayMemorySize);
			TimeFormat = QBParameter.Globals.GetString("Log.TimeFormat", DefaultLogTimeFormat);

			// Only file-type loggers with Log.<name>.ToFile true (the default) open a file;
			// ForEvent and disabled loggers stop after setting their level.
			if (Type == LogType.File && QBParameter.Globals.GetBool("Log." + name + ".ToFile", DefaultLogToFile)) 
			{
				DateTime now = DateTime.Now;
				LogPeriod = QBParameter.Globals.GetInt("Log." + name + ".Period", DefaultLogPeriod);
				LogPrefix = startuppath + QBParameter.Globals.GetString("Log." + name + ".File", ".\\log\\" + name);
				prevFileName = GetLogName(now);
				NewLog(now);
				CheckOldLog(now);
			}
		}

		public void Initialize()
		{
			CurrentLevel = LogLevel.GetByName(QBParameter.Globals.GetString("Log." + name + ".LogLevel", DefaultLogLevel));
			TimeFormat = QBParameter.Globals.GetString("Log.TimeFormat", DefaultLogTimeFormat);

			if (Type == LogType.File && QBParameter.Globals.GetBool("Log." + name + ".ToFile", DefaultLogToFile)) 
			{
				DateTime now = DateTime.Now;
				LogPeriod = QBParameter.Globals.GetInt("Log." + name + ".Period", DefaultLogPeriod);
				LogPrefix = Path.GetFullPath(QBParameter.Globals.GetString("Log." + name + ".File", Path.Combine(GetDefaultPath(), name)));
				prevFileName = GetLogName(now);
				NewLog(now);
				CheckOldLog(now);
			}
		}

		/// <summary>
		/// Deletes each file in the prefix's directory whose full path starts with the prefix and
		/// sorts at or before the name the cutoff date would produce. With the default yyyyMMdd
		/// postfix, string order matches date order, so with LogPeriod 100, files dated 100 or more
		/// days back are removed and newer ones stay.
		/// </summary>
		public void CheckOldLog(DateTime now)
		{
			string path = Path.GetDirectoryName(logPrefix);
			DirectoryInfo dir = new DirectoryInfo(path);
			DateTime deleteDate = now.AddDays(-LogPeriod);
			string limitOfDeleteFileName = GetLogName(deleteDate);
			FileInfo[] ary = dir.GetFiles();
			foreach (FileInfo file in ary)
			{
				if (file.FullName.StartsWith(logPrefix) && file.FullName.CompareTo(limitOfDeleteFileName) <= 0)
				{
					file.Delete();
				}
			}
		}

		public void WriteVersion(bool created)
		{
			version = QBParameter.Globals.GetString("System.Version", DefaultSystemVersion);
			Assembly id = Assembly.GetExecutingAssembly();
			AssemblyName an = id.GetName();
			Version appver = an.Version;
			// ForAccess gets a boot element, and only a newly created file also gets the XML
			// declaration and the opening log root. Other loggers write a plain line at Always, so
			// it passes any level filter.
			if (this.Equals(ForAccess))
			{
				if (created)
				{
					xmlWriter.WriteStartDocument();
					xmlWriter.WriteStartElement("log");
				}
				xmlWriter.WriteStartElement("boot");
				xmlWriter.WriteAttributeString("version", version);
				xmlWriter.WriteAttributeString("appVersion", appver.ToString());
				xmlWriter.WriteAttributeString("time", DateTime.Now.ToString(TimeFormat));
				xmlWriter.WriteEndElement();
			}
			else
			{
				Write(LogLevel.Always, this, "## SystemVersion:{0} AssemblyVerion:{1}", version, appver.ToString());
			}
		}

		/// <summary>
		/// Builds prefix + date formatted by LogPostfix + extension; with the defaults, a ForDebug
		/// prefix yields ForDebug, eight date digits and .log, so the name changes once a day.
		/// </summary>
		public string GetLogName(DateTime now)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(LogPrefix);
			sb.Append(now.ToString(LogPostfix));
			sb.Append(LogExtention);
			return sb.ToString();
		}

		/// <summary>
		/// Forces a full garbage collection and refreshes the process data before reading private
		/// bytes, so the figure is memory left after collection.
		/// </summary>
		public long CheckMemory()
		{
			Process p = Process.GetCurrentProcess();
			GC.Collect();
			p.Refresh();
			return p.PrivateMemorySize64;
		}

		/// <summary>
		/// Closes the current writer, deletes the one file exactly LogPeriod days old, and opens
		/// today's file for append with shared read/write access. It then wraps that file in the
		/// XML writer and serializer used for the access log. created is false for an existing
		/// file, and WriteVersion then skips the XML header.
		/// </summary>
		public void NewLog(DateTime now) 
		{
			if (Type == LogType.File) 
			{
				prevFileName = GetLogName(now);
				if (logWriter != null) 
				{
					logWriter.Close();
					logWriter.Dispose();
					logWriter = null;
				}
				if (QBParameter.Globals.GetBool("Log." + name + ".ToFile", DefaultLogToFile)) 
				{
					DateTime old = now.AddDays(-LogPeriod);
					string oldFilename = GetLogName(old);
					if (File.Exists(oldFilename)) 
					{
						File.Delete(oldFilename);
					}
					bool created = true;
					string newFilename = GetLogName(now);
					if (File.Exists(newFilename)) 
					{
						created = false;
					}
					logWriter = new StreamWriter(new FileStream(newFilename, FileMode.Append, FileAccess.Write, FileShare.ReadWrite), Encoding.Default);
					xmlWriter = new XmlTextWriter(logWriter);
					xmlWriter.Formatting = System.Xml.Formatting.Indented;
					serializer = new QBSerializer(xmlWriter);
					WriteVersion(created);
				}
			}
		}

		/// <summary>
		/// Rolls over ForDebug and ForAccess whichever instance it is called on; ForEvent has no
		/// file.
		/// </summary>
		public void AllNewLog(DateTime now) 
		{
			ForDebug.NewLog(now);
			ForAccess.NewLog(now);
		}

		public void Write(LogLevel level, object sender, string statement)
		{
			Write(level, sender, statement, (object[])null);
		}

		/// <summary>
		/// With CurrentLevel Info (70), a Debug (40) message is dropped and an Error (80) message
		/// is written. Only ForDebug and ForEvent produce output here; ForAccess writes nothing
		/// through this overload. Exceptions inside the lock are printed to the console instead of
		/// reaching the caller.
		/// </summary>
		public void Write(LogLevel level, object sender, string statement, params object[] args)
		{
			lock (this)
			{
				try 
				{
					if (level.Level >= CurrentLevel.Level)
					{
						DateTime now = DateTime.Now;

						if (this.Equals(ForDebug))
						{
							// Write Debug Output
							StringBuilder sb = new StringBuilder();
							sb.Append(DateTime.Now.ToString(TimeFormat));
							if (level != null)
							{
								sb.Append(" ");
								if (ClassicLevel)
								{
									sb.Append("[").Append(level.ClassicName).Append("]");
								}
								else
								{
									sb.Append("[").Append(level.Name).Append("]");
								}
							}
							if (doesDisplayMemorySize)
							{
								sb.Append(" ");
								sb.Append("[").Append(CheckMemory().ToString("#,#")).Append("byte]");
							}
							if (sender != null)
							{
								sb.Append(" ");
								sb.Append("<").Append(sender.ToString()).Append(">");
							}
							if (statement != null)
							{
								sb.Append(" ");
								if (args == null)
								{
									sb.Append(statement);
								}
								else
								{
									sb.AppendFormat(statement, args);
								}
							}
							if (QBParameter.Globals.GetBool("Log.ToConsole", DefaultLogToConsole))
							{
								Console.WriteLine(sb.ToString());
								Console.Out.Flush();
							}
							if (logWriter != null)
							{
								// A different name means the date has moved on, so NewLog switches
								// to the new day's file before this line is written.
								if (!prevFileName.Equals(GetLogName(now)))
								{
									NewLog(now);
								}
								logWriter.WriteLine(sb.ToString());
								this.logWriter.Flush();
							}
						}
						else if (this.Equals(ForEvent))
						{
							StringBuilder sb = new StringBuilder();
							if (args == null)
							{
								sb.Append(statement);
							}
							else
							{
								sb.AppendFormat(statement, args);
							}
							// Writes only the message, with no time, level or sender, to the event
							// log under a fixed source name.
							EventLog.WriteEntry("VELVEREL", sb.ToString());
						}
					}
				} 
				catch (Exception e) 
				{
					Console.WriteLine(e.ToString());
					Console.WriteLine(e.StackTrace);
				}
			}
		}

		public void Write(
			string tagname, 
			IDictionary<object, object> context, 
			IDictionary<object, object> request, 
			IDictionary<object, object> response) 
		{
			Write(tagname, context, request, response, null);
		}
	
		public void Write(
			string tagname, 
			IDictionary<object, object> context, 
			IDictionary<object, object> request, 
			IDictionary<object, object> response,
			IDictionary<object, object> attribute) 
		{
			// Returns at once when no file was opened, e.g. before Initialize or when ToFile is
			// false.
			if (xmlWriter == null)
			{
				return;
			}
			lock (this)
			{
				try
				{
					// Writes one element named tagname with the given attributes and a time
					// attribute, then context, request and response as child dictionaries.
					// Attributes come before any child because an XML writer accepts no attributes
					// after content.
					if (this.Equals(ForAccess))
					{
						DateTime now = DateTime.Now;
						if (!prevFileName.Equals(GetLogName(now)))
						{
							NewLog(now);
						}
						xmlWriter.WriteStartElement(tagname);
						if (attribute != null)
						{
							foreach (object key in attribute.Keys)
							{
								xmlWriter.WriteAttributeString(key.ToString(), attribute[key].ToString());
							}
						}
						xmlWriter.WriteAttributeString("time", DateTime.Now.ToString(TimeFormat));
						if (context != null) 
						{
							serializer.WriteDictAs("context", context);
						}
						if (request != null) 
						{
							serializer.WriteDictAs("request", request);
						}
						if (response != null) 
						{
							serializer.WriteDictAs("response", response);
						}
						xmlWriter.WriteEndElement();
						xmlWriter.Flush();
					}
				}
				catch (Exception e)
				{
					Console.WriteLine(e.ToString());
					Console.WriteLine(e.StackTrace);
				}
			}
		}
	}
}
