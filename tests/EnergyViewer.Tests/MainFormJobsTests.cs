/*
 * Drives MainForm through reflection, as a user would, for the jobs beyond viewing: building a
 * file from a device folder and appending to it, merging, CSV export, the settings dialogs and
 * comparing two files. Dialogs that appear during a call are answered by callbacks given to
 * UI.AutoAnswer, which passes each visible form to the callback once. Results are read from the
 * GraphParam of XDBFileUtil.CurrentDB, the file the window shows. Expected values are traced from
 * the generated data: a counter rising 0.01 kWh every 10 s, and power of 2 kW plus a tenth of the
 * hour.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using EnergyViewer.Common;
using EnergyViewer.Forms;
using EnergyViewer.Properties;
using Xunit;

namespace EnergyViewer.Tests
{
    /// <summary>At the window: CSV export, settings, comparison.</summary>
    public class MainFormJobsTests
    {
        /// <summary>
        /// YData keys: the device and the channel kind joined by "_-_".
        /// </summary>
        static readonly string EnergyKey = TestData.Device + "_-_" + TestData.Energy;
        static readonly string PowerKey = TestData.Device + "_-_" + TestData.Power;

        /// <summary>
        /// Reads MainForm's private graphUtil, which holds one GraphParam per open file, looked up
        /// by database path.
        /// </summary>
        static GraphUtil Graph(MainForm f)
        {
            return UI.Field<GraphUtil>(f, "graphUtil");
        }

        /// <summary>
        /// The GraphParam of the shown file, as opposed to a compared one.
        /// </summary>
        static GraphParam Param(MainForm f)
        {
            return Graph(f).GraphParam[XDBFileUtil.CurrentDB];
        }

        /// <summary>Answers the summary dialogs: every device and channel, once the scan is over.</summary>
        static void AnswerSummary(Form d)
        {
            // AutoAnswer calls this once for each form that becomes visible; forms of any other
            // type are left alone.
            if (d is SummaryDialog)
            {
                // The dialog scans on its own worker thread, so a timer polls every 50 ms from the
                // message loop instead of blocking the UI thread.
                var poll = new Timer { Interval = 50 };
                poll.Tick += (s, e) =>
                {
                    var scan = UI.Field<System.Threading.Thread>(d, "_workerThread");
                    // A null thread means the scan has not started yet. Exec is pressed only once
                    // the thread has run to its end and the cancel button is hidden.
                    if (scan == null || scan.IsAlive || UI.Field<Button>(d, "ProcessCancelButton").Visible) return;
                    // Disposing the timer stops its ticks, so the rows are ticked and Exec is
                    // pressed only once.
                    poll.Dispose();
                    // Queued with BeginInvoke, so the ticking and the click run from the dialog's
                    // message loop after this tick handler has returned.
                    d.BeginInvoke((MethodInvoker)delegate
                    {
                        foreach (DataRow r in UI.Field<DataTable>(d, "_summaryDT").Rows) r[0] = true;
                        UI.Invoke(d, "ExecButton_Click");
                    });
                };
                poll.Start();
            }
            else if (d is SelectChannelDialog)
            {
                // Ticks the first column of every channel row, so every channel is taken.
                foreach (DataRow r in UI.Field<DataTable>(d, "_channelTable").Rows) r[0] = true;
                // The OK click is queued in the same way as Exec above, to run after this callback
                // returns.
                d.BeginInvoke((MethodInvoker)delegate { UI.Invoke(d, "OkButton_Click"); });
            }
        }

        [Fact]
        public void NewFromFolderAndAppendShowTheBuiltFile()
        {
            // Two one-day folders. The second starts the day after the first, so appending it
            // extends the file to two days.
            string day1 = TestData.WriteDeviceFolder(TestData.NewDir("new-dev"), TestData.Start, 1);
            string day2 = TestData.WriteDeviceFolder(TestData.NewDir("append-dev"), TestData.Start.AddDays(1), 1);
            using (var f = new MainForm())
            using (UI.AutoAnswer(AnswerSummary))
            {
                f.Show();
                // Summary gets the folder and false to build a new file; AnswerSummary answers the
                // dialogs it opens.
                UI.Invoke(f, "Summary", day1, false);
                Assert.True(UI.Field<bool>(f, "dbOpen"));
                // The new file is open but has not been saved yet, so it counts as changed.
                Assert.True(UI.Field<bool>(f, "isChanged"));
                // One day from Start gives data up to 23:59 of that day.
                Assert.Equal(TestData.Start.AddDays(1).AddMinutes(-1), Param(f).EndDataDate);
                Assert.Equal(2, Param(f).GraphState.DtChannel.Rows.Count);

                // Passing true appends the second day: the start stays the same and the end moves
                // to 23:59 of the second day.
                UI.Invoke(f, "Summary", day2, true);
                Assert.Equal(TestData.Start, Param(f).StartDataDate);
                Assert.Equal(TestData.Start.AddDays(2).AddMinutes(-1), Param(f).EndDataDate);
                UI.Field<RadioButton>(f, "MonthRadio").Checked = true;
                // The month view has one entry per day. Index 15 holds a whole day, about 86.4 kWh
                // from 8640 readings 0.01 kWh apart; precision 1 also accepts 86.39.
                Assert.Equal(86.4, Param(f).YData[EnergyKey][15], 1);
            }
        }

        [Fact]
        public void MergeShowsTheMergedFileAndListsTheUnreadableOne()
        {
            string good = TestData.SampleCopy("merge-good");
            string bad = Path.Combine(TestData.NewDir("merge-bad"), "bad.xdb");
            // A text file with an .xdb name, which cannot be read as a database.
            File.WriteAllText(bad, "this is not a database, only some text long enough to be read as a header.....");
            int errorDialogs = 0;
            using (var f = new MainForm())
            {
                f.Show();
                // Only the error dialog is answered here: it is counted and then closed.
                using (UI.AutoAnswer(d =>
                {
                    if (d is OpenFileErrorDialog)
                    {
                        errorDialogs++;
                        d.BeginInvoke((MethodInvoker)delegate { d.Close(); });
                    }
                }))
                {
                    // The cast keeps the string array as one argument. Passed bare, it would
                    // become the params array itself, giving two arguments.
                    UI.Invoke(f, "Marge", (object)new[] { good, bad });
                }
                // The unreadable file raises exactly one error dialog, and the merge still opens a
                // file.
                Assert.Equal(1, errorDialogs);
                Assert.True(UI.Field<bool>(f, "dbOpen"));
                // The start date and both channels come from the good copy of the sample.
                Assert.Equal(TestData.Start, Param(f).StartDataDate);
                Assert.Equal(2, Param(f).GraphState.DtChannel.Rows.Count);
            }
        }

        [Fact]
        public void CsvExportsWriteTheViewAndAllData()
        {
            string dir = TestData.NewDir("csv");
            using (var f = new MainForm(TestData.SampleCopy("csv")))
            {
                // The view CSV follows what is shown, here the first day by hours.
                UI.Field<RadioButton>(f, "Date60Radio").Checked = true;
                var csv = new CSVUtil(Param(f));
                // The default name is the device, three dashes and the shown day as yyyyMMdd.
                Assert.Equal("KM001---20240115.csv", csv.GetDefaultCSVFileName());
                csv.FileName = Path.Combine(dir, "view.csv");
                csv.SaveCSVFile();
                string[] view = File.ReadAllLines(csv.FileName);
                // 25 lines are the 24 hourly rows plus one line before them. view[6] is therefore
                // hour 5, whose energy is 360 × 0.01 = 3.6 kWh.
                Assert.Equal(25, view.Length);
                Assert.Contains("2024/01/15", view[6]);
                Assert.Contains(",3.6", view[6]);

                csv.FileName = Path.Combine(dir, "all.csv");
                // ProgressWatcher takes its maximum from the writer before the export starts.
                var pw = new ProgressWatcher("{0}", csv.ProgressMaximumValue);
                csv.SaveDrEcoM2MFile(pw);
                string[] all = File.ReadAllLines(csv.FileName);
                // The full export ignores the view: one first line, then one DATA line per minute
                // of both days, 1 + 2 × 24 × 60 = 2881.
                Assert.Equal(1 + 2 * 24 * 60, all.Length);
                Assert.All(all.Skip(1), l => Assert.StartsWith("DATA,", l));

                // The view reads its own hour again, not the last hour that the export read (power 4.3 kW).
                UI.Field<RadioButton>(f, "HourRadio").Checked = true;
                // Minute 30 of hour 0 has power 2 + 0/10 = 2.0 kW.
                Assert.Equal(2.0, Param(f).YData[PowerKey][30], 3);
            }
        }

        [Fact]
        public void SettingsChangedInTheDialogsAreKeptAndRedrawn()
        {
            string dir = TestData.NewDir("settings");
            try
            {
                using (var f = new MainForm(TestData.SampleCopy("settings")))
                using (UI.AutoAnswer(d =>
                {
                    if (d is SettingDialog)
                    {
                        // Work in the settings dialog runs from its own loop: price 25, then the
                        // CSV and channel buttons, whose dialogs are answered by the branches
                        // below when they appear, then OK.
                        d.BeginInvoke((MethodInvoker)delegate
                        {
                            UI.Field<TextBox>(d, "PriceRateTextBox").Text = "25";
                            UI.Invoke(d, "CSVButton_Click");
                            UI.Invoke(d, "ChannelButton_Click");
                            UI.Invoke(d, "OkButton_Click");
                        });
                    }
                    else if (d is CsvSettingDialog)
                    {
                        // UTF-8 is chosen before OK is queued.
                        UI.Field<RadioButton>(d, "Utf8RadioButton").Checked = true;
                        d.BeginInvoke((MethodInvoker)delegate { UI.Invoke(d, "OkButton_Click"); });
                    }
                    else if (d is ChannelSettingDialog)
                    {
                        // The energy channel's factor becomes 2.
                        var table = (DataTable)UI.Field<DataGridView>(d, "ChannelGrid").DataSource;
                        // The row is found by column 2, the channel kind; Single fails the test
                        // unless the energy channel is there exactly once.
                        table.Rows.Cast<DataRow>().Single(r => r[2].ToString() == TestData.Energy)[6] = "2";
                        d.BeginInvoke((MethodInvoker)delegate { UI.Invoke(d, "OkButton_Click"); });
                    }
                    else if (d.GetType().Name.Contains("MessageBox"))
                    {
                        // Every message box that appears during the settings is answered Yes.
                        UI.Press(d, DialogResult.Yes);
                    }
                }))
                {
                    UI.Field<RadioButton>(f, "Date60Radio").Checked = true;
                    UI.Invoke(f, "SettingMenuItem_Click");

                    // Both values were written to Settings.Default, which later tests also read.
                    Assert.Equal(25, Settings.Default.PriceRate);
                    Assert.True(Settings.Default.UTF8Encoding);
                    GraphParam p = Param(f);
                    // Hour 5 energy of 3.6 kWh, times the factor 2, gives 7.2.
                    Assert.Equal(7.2, p.YData[EnergyKey][5], 3);
                    // This is the cost of data type 1, energy. The first day has 86.39 kWh, since
                    // its first reading has nothing before it: 8639 increments. That gives 86.39 ×
                    // factor 2 × price 25 ≈ 4319.5.
                    Assert.Equal(2 * 86.39 * 25, p.StatsData.Values.Single(s => s.DataTypeId == "1").CostValue, 1);
                    Assert.True(UI.Field<bool>(f, "isChanged"));
                }
            }
            finally
            {
                // The settings persist, so price and encoding are reset and saved even when an
                // assertion fails.
                Settings.Default.PriceRate = 0;
                Settings.Default.UTF8Encoding = false;
                Settings.Default.Save();
            }
        }

        [Fact]
        public void ComparisonShowsBothFiles()
        {
            // The compared file is saved with its axes swapped: left power, right energy.
            string compPath = TestData.SampleCopy("comp");
            using (var c = new MainForm(compPath))
            {
                // Index 1 on both combos puts power on the left and energy on the right, which is
                // how the compared file is saved.
                UI.Field<ComboBox>(c, "LeftAxisCombo").SelectedIndex = 1;
                UI.Field<ComboBox>(c, "RightAxisCombo").SelectedIndex = 1;
                UI.Invoke(c, "Save", compPath);
            }
            using (var f = new MainForm(TestData.SampleCopy("main")))
            {
                UI.Field<RadioButton>(f, "Date60Radio").Checked = true;
                // Opens the saved file as the comparison beside the shown one.
                UI.Invoke(f, "OpenCompare", compPath);
                GraphUtil g = Graph(f);
                // There are two GraphParams: one for the shown file and one for the compared file.
                Assert.Equal(2, g.GraphParam.Keys.Count);
                // The compared one is the entry whose database path is not CurrentDB.
                GraphParam comp = g.GraphParam.Values.Single(p => p.GraphState.DbPath != XDBFileUtil.CurrentDB);
                // It follows the view's axis data types, on opening and on a change of an axis.
                Assert.Equal(new[] { "1", "2" }, Param(f).GraphState.AxisStateList.Select(a => a.DatatypeId));
                // The compared file was saved as power then energy, but it takes the view's energy
                // then power.
                Assert.Equal(new[] { "1", "2" }, comp.GraphState.AxisStateList.Select(a => a.DatatypeId));
                // The compared file follows the shown range; each file draws its own total bar.
                Assert.Equal(GraphState.DateRange.Date60, comp.GraphState.DateRangeState);
                // The compared file has 24 hourly points, and its hour-5 total is 3.6 kWh, the
                // same as the shown file's.
                Assert.Equal(24, comp.XData.Length);
                Assert.Equal(3.6, comp.YTotal[5], 3);
                // The first chart group has one bar series per file.
                Assert.Equal(2, UI.Field<C1.Win.C1Chart.C1Chart>(f, "Chart").ChartGroups[0].ChartData.SeriesList.Count);

                // The pattern changes both files.
                UI.Field<RadioButton>(f, "CompRadio").Checked = true;
                Assert.Equal(GraphState.Pattern.Comp, comp.GraphState.PatternState);

                // A CSV of both files; its header is checked against a single-file export of the
                // same view.
                var csv = new CSVUtil(Param(f), comp);
                csv.FileName = Path.Combine(TestData.NewDir("compcsv"), "comp.csv");
                csv.SaveCSVFile();
                string[] lines = File.ReadAllLines(csv.FileName);
                var single = new CSVUtil(Param(f));
                single.FileName = Path.Combine(TestData.NewDir("singlecsv"), "single.csv");
                single.SaveCSVFile();
                int n1 = File.ReadAllLines(single.FileName)[0].Split(',').Count(c => c.Contains("KM001"));
                Assert.True(n1 > 0);
                // Both files use device KM001, so the combined header has twice as many KM001
                // columns, while the line count stays 25.
                Assert.Equal(2 * n1, lines[0].Split(',').Count(c => c.Contains("KM001")));
                Assert.Equal(25, lines.Length);

                UI.Field<ComboBox>(f, "RightAxisCombo").SelectedIndex = 1;
                // Right combo index 1 is energy, so the view shows energy on both axes, and the
                // compared file follows with 1, 1.
                Assert.Equal(new[] { "1", "1" }, comp.GraphState.AxisStateList.Select(a => a.DatatypeId));
            }
        }
    }
}
