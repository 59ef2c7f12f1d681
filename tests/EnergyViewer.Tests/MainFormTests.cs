/*
 * Opens copies of the shared two-day sample .xdb in MainForm and sets its view controls through
 * private fields: range radios, pattern, the date control, the channel check box and the axis
 * combos. It then checks the graph data and chart that result, and finally saves and reopens the
 * file. Param is fetched again after each change to read the redrawn data of
 * XDBFileUtil.CurrentDB. Expected numbers follow from the sample: 0.01 kWh every 10 s makes 0.06
 * kWh a minute, 3.6 an hour and about 86.4 a day, and power at hour h is 2 + h/10 kW.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using EnergyViewer.Common;
using EnergyViewer.Forms;
using EnergyViewer.Forms.Controls;
using MyFileIO.Exceptions;
using Xunit;

namespace EnergyViewer.Tests
{
    /// <summary>Open an .xdb and show its graph, change the view, save and reopen.</summary>
    public class MainFormTests
    {
        /// <summary>
        /// YData keys: the device and the channel kind joined by "_-_".
        /// </summary>
        static readonly string EnergyKey = TestData.Device + "_-_" + TestData.Energy;
        static readonly string PowerKey = TestData.Device + "_-_" + TestData.Power;

        static GraphParam Param(MainForm f)
        {
            return UI.Field<GraphUtil>(f, "graphUtil").GraphParam[XDBFileUtil.CurrentDB];
        }

        /// <summary>
        /// Setting Checked raises the radio button's CheckedChanged event, as a click would.
        /// </summary>
        static void Click(MainForm f, string radio)
        {
            UI.Field<RadioButton>(f, radio).Checked = true;
        }

        /// <summary>The date control's next button, pressed on the shown window.</summary>
        static void Next(MainForm f)
        {
            // PerformClick raises Click only when the button can be selected, so the window is
            // shown and messages are pumped for 100 ms first.
            f.Show();
            UI.Pump(100);
            UI.Field<Button>(UI.Field<DateStateControl>(f, "DateState"), "CurrentNextButton").PerformClick();
        }

        static int Points(double[] y)
        {
            // Counts the slots holding data; HOLE_VALUE marks a slot with none.
            return y.Count(v => v != Constants.HOLE_VALUE);
        }

        [Fact]
        public void OpenShowsEveryRangeOfTheFile()
        {
            using (var f = new MainForm(TestData.SampleCopy("open")))
            {
                GraphParam p = Param(f);
                // Two days of data: the whole-period view is the first day, by half hours, energy as the total bar.
                Assert.Equal(GraphState.Range.Date, p.GraphState.RangeState);
                // The view starts at midnight of the first day.
                Assert.Equal(TestData.Start, p.GraphState.DateState);
                Assert.Equal("1", p.GraphState.AxisStateList[0].DatatypeId);
                Assert.Equal("2", p.GraphState.AxisStateList[1].DatatypeId);
                Assert.Equal(2, p.GraphState.DtChannel.Rows.Count);
                var chart = UI.Field<C1.Win.C1Chart.C1Chart>(f, "Chart");
                // Group 0 draws the energy bars and group 1 the power line.
                Assert.Equal(C1.Win.C1Chart.Chart2DTypeEnum.Bar, chart.ChartGroups[0].ChartType);
                Assert.Equal(C1.Win.C1Chart.Chart2DTypeEnum.XYPlot, chart.ChartGroups[1].ChartType);
                // The power line moves its axis to the left; each axis keeps the unit of its own data.
                Assert.Equal(C1.Win.C1Chart.CompassEnum.West, chart.ChartArea.AxisY2.Compass);
                Assert.Equal("kWh", chart.ChartArea.AxisY.Text);
                Assert.Equal("kW", chart.ChartArea.AxisY2.Text);

                Click(f, "Date60Radio");
                p = Param(f);
                // By hours there are 24 points. Hour 5 energy is 360 × 0.01 = 3.6 kWh, and its
                // power is 2 + 5/10 = 2.5 kW.
                Assert.Equal(24, p.XData.Length);
                Assert.Equal(3.6, p.YData[EnergyKey][5], 3);
                Assert.Equal(2.5, p.YData[PowerKey][5], 3);
                // The day totals 86.39 kWh, because the file's first reading adds nothing; the
                // range allows for that.
                Assert.InRange(p.YTotal.Sum(), 86.3, 86.4);

                Click(f, "HourRadio");
                p = Param(f);
                // The hour view has 60 minute slots, all filled. Each minute holds six 10 s steps
                // of 0.01, which is 0.06 kWh.
                Assert.Equal(60, p.XData.Length);
                Assert.Equal(60, Points(p.YData[EnergyKey]));
                Assert.Equal(0.06, p.YData[EnergyKey][30], 3);

                Click(f, "MinuteRadio");
                p = Param(f);
                // The minute view has 60 slots, one per second. Index 20 holds one 0.01 step, and
                // index 25 falls between the 10 s readings, so it is a hole.
                Assert.Equal(60, p.XData.Length);
                Assert.Equal(0.01, p.YData[EnergyKey][20], 3);
                Assert.Equal(Constants.HOLE_VALUE, p.YData[EnergyKey][25]);

                Click(f, "MonthRadio");
                p = Param(f);
                // The 31 days of January, with only the two sample days filled.
                Assert.Equal(31, p.XData.Length);
                Assert.Equal(2, Points(p.YData[EnergyKey]));
                Assert.Equal(86.4, p.YData[EnergyKey][15], 1);

                Click(f, "YearRadio");
                p = Param(f);
                // Twelve months. January holds both days, 86.39 + 86.4 = 172.79, which rounds to
                // 172.8; February is a hole.
                Assert.Equal(12, p.XData.Length);
                Assert.Equal(172.8, p.YData[EnergyKey][0], 1);
                Assert.Equal(Constants.HOLE_VALUE, p.YData[EnergyKey][1]);
            }
        }

        [Fact]
        public void DayViewByHalfHoursKeepsAllPoints()
        {
            using (var f = new MainForm(TestData.SampleCopy("half")))
            {
                Click(f, "DayRadio");
                Click(f, "Date30Radio");
                GraphParam p = Param(f);
                Assert.Equal(GraphState.DateRange.Date30, p.GraphState.DateRangeState);
                // 48 half hours, all filled. Half hour 11 (05:30 to 06:00) is 180 × 0.01 = 1.8
                // kWh.
                Assert.Equal(48, p.XData.Length);
                Assert.Equal(48, Points(p.YData[EnergyKey]));
                Assert.Equal(1.8, p.YData[EnergyKey][11], 3);
                Assert.Equal(48, Points(p.YData[PowerKey]));
            }
        }

        [Fact]
        public void EachViewControlRedraws()
        {
            using (var f = new MainForm(TestData.SampleCopy("view")))
            {
                var chart = UI.Field<C1.Win.C1Chart.C1Chart>(f, "Chart");
                Click(f, "Date60Radio");

                // Pattern: the energy bars stack.
                Click(f, "StackRadio");
                Assert.Equal(GraphState.Pattern.Stack, Param(f).GraphState.PatternState);
                Assert.True(chart.ChartGroups[0].Stacked);

                // Next day through the date control.
                Next(f);
                // Next moves the by-hours view one day forward; hour 23 of that day is again 3.6
                // kWh.
                Assert.Equal(TestData.Start.AddDays(1), Param(f).GraphState.DateState);
                Assert.Equal(3.6, Param(f).YData[EnergyKey][23], 3);

                // Channel check box off: the energy channel leaves the graph.
                UI.Invoke(f, "ChannelGrid_CellContentClick", f, new DataGridViewCellEventArgs(0, 0));
                // The third argument makes the string comparison ignore case.
                Assert.Equal("False", Param(f).GraphState.DtChannel.Rows[0]["check"].ToString(), true);
                // With energy unchecked, no bar total is left.
                Assert.Equal(0, Param(f).YTotal.Sum());

                // Axes: power on the left as a line, nothing on the right.
                UI.Field<ComboBox>(f, "LeftAxisCombo").SelectedIndex = 1;
                UI.Field<ComboBox>(f, "RightAxisCombo").SelectedIndex = 0;
                // Left index 1 is power and right index 0 is empty. Group 0 then becomes a line
                // with the one power series, and group 1 has no series.
                Assert.Equal("2", Param(f).GraphState.AxisStateList[0].DatatypeId);
                Assert.Equal("", Param(f).GraphState.AxisStateList[1].DatatypeId);
                Assert.Equal(C1.Win.C1Chart.Chart2DTypeEnum.XYPlot, chart.ChartGroups[0].ChartType);
                Assert.Equal(1, chart.ChartGroups[0].ChartData.SeriesList.Count);
                Assert.Equal(0, chart.ChartGroups[1].ChartData.SeriesList.Count);
            }
        }

        [Fact]
        public void SavedStateOpensAgainAsSaved()
        {
            string xdb = TestData.SampleCopy("save");
            using (var f = new MainForm(xdb))
            {
                // Hour view, comparison pattern and one step forward, then a save through the menu
                // handler.
                Click(f, "HourRadio");
                Click(f, "CompRadio");
                Next(f);
                UI.Invoke(f, "SaveMenuItem_Click");
                Assert.False(UI.Field<bool>(f, "isChanged"));
            }
            using (var f = new MainForm(xdb))
            {
                GraphState s = Param(f).GraphState;
                Assert.Equal(GraphState.Range.Hour, s.RangeState);
                Assert.Equal(GraphState.Pattern.Comp, s.PatternState);
                // Next in the hour view moves one hour, so the saved date is 01:00 of the first
                // day.
                Assert.Equal(TestData.Start.AddHours(1), s.DateState);
                Assert.True(UI.Field<RadioButton>(f, "HourRadio").Checked);
                // The reopened hour is read in full, with all 60 minutes filled.
                Assert.Equal(60, Points(Param(f).YData[EnergyKey]));
            }
        }

        [Fact]
        public void MissingFileIsRefusedAndNotCreated()
        {
            string missing = Path.Combine(TestData.NewDir("missing"), "none.xdb");
            var texts = new List<string>();
            // Declared outside the scope, so a form built while message boxes are being closed can
            // still be disposed after that scope ends.
            MainForm f = null;
            using (UI.CloseMessageBoxes(texts))
            {
                // The constructor's message box is closed and its text recorded.
                f = new MainForm(missing);
            }
            using (f)
            {
                Assert.False(File.Exists(missing));
                // Exactly one message appears, and no file is created in place of the missing one.
                Assert.Single(texts);
                Assert.False(UI.Field<bool>(f, "dbOpen"));
            }
        }

        [Fact]
        public void DamagedFileThrowsDataBroken()
        {
            string bad = Path.Combine(TestData.NewDir("broken"), "broken.xdb");
            File.WriteAllText(bad, "this is not a database, only some text long enough to be read as a header.....");
            // The constructor throws DataBrokenException instead of returning a form.
            Assert.Throws<DataBrokenException>(() => new MainForm(bad));
        }
    }
}
