/*
 * Tests QBParameter and the debug Logger. The first test writes a temporary XML file with typed
 * params and reads it. It deletes the file before asserting, so the checks rely on values kept by
 * the QBParameter object. A missing name must give back the default. The second points
 * Logger.ForDebug at a fresh folder through static state (QBParameter.Globals and the ForDebug
 * logger). It then changes LogPostfix so the next write finds a different log name and must start
 * a new file.
 */
using System;
using System.IO;
using Util;
using Xunit;

namespace Libraries.Tests
{
    public class UtilTests
    {
        [Fact]
        public void ConfigFileValuesAreReadWithTheirTypes()
        {
            string path = Path.GetTempFileName();
            File.WriteAllText(path,
                "<params>" +
                "<param name=\"Log.ForDebug.LogLevel\" type=\"string\">Debug</param>" +
                "<param name=\"Log.ForDebug.Period\" type=\"int\">30</param>" +
                "<param name=\"Rate\" type=\"double\">1.5</param>" +
                "<param name=\"Log.ToConsole\" type=\"bool\">false</param>" +
                "</params>");
            var p = new QBParameter();
            p.ReadXmlFromFile(path);
            File.Delete(path);

            Assert.Equal("Debug", p.GetString("Log.ForDebug.LogLevel", "Info"));
            Assert.Equal(30, p.GetInt("Log.ForDebug.Period", 100));
            Assert.Equal(1.5, p.GetDouble("Rate", 0));
            Assert.False(p.GetBool("Log.ToConsole", true));
            Assert.Equal(7, p.GetInt("Missing", 7));
        }

        [Fact]
        public void DebugLogWritesLinesAndKeepsTheLineThatRollsTheDayOver()
        {
            // A Guid in the name keeps this run's log files apart from any other run.
            string dir = Path.Combine(Path.GetTempPath(), "logtest" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // Globals is static, so this setting stays in place for later tests in the same
            // process.
            QBParameter.Globals["Log.ForDebug.File"] = "/ForDebug";
            Logger.ForDebug.Initialize(dir);
            Logger.ForDebug.Write(LogLevel.Always, this, "first line {0}", 1);
            // The current time gives the name of the file the line was just written to.
            string first = Logger.ForDebug.GetLogName(DateTime.Now);
            Assert.Contains("first line 1", ReadShared(first));

            // A new log name stands for the next day: the line that notices it starts a new file.
            Logger.ForDebug.LogPostfix = "'next'yyyyMMdd";
            Logger.ForDebug.Write(LogLevel.Always, this, "after rollover");
            string next = Logger.ForDebug.GetLogName(DateTime.Now);
            // The new postfix must give a different name, or this test would not show a rollover.
            Assert.NotEqual(first, next);
            Assert.Contains("after rollover", ReadShared(next));
        }

        private static string ReadShared(string path)
        {
            // FileShare.ReadWrite lets the file be read while the logger may still hold it open
            // for writing.
            using (var s = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (var r = new StreamReader(s))
            {
                return r.ReadToEnd();
            }
        }
    }
}
