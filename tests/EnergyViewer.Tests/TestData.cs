using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using EnergyViewer.Common;
using EnergyViewer.Forms;
using Xunit;

// The program keeps one work folder per process (current.xdb, work.xdb): the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace EnergyViewer.Tests
{
    /// <summary>Device files and .xdb files made through the program's own code.</summary>
    internal static class TestData
    {
        public const string Device = "KM001";
        public const string Energy = "INTEGRAL_POWER_CONSUMPTION";
        public const string Power = "POWER";
        public static readonly DateTime Start = new DateTime(2024, 1, 15);
        static readonly string Root = Path.Combine(Path.GetTempPath(), "ev-tests-" + System.Diagnostics.Process.GetCurrentProcess().Id);

        static TestData()
        {
            // The test host does not run exit handlers: folders of earlier runs are removed here.
            foreach (string dir in Directory.GetDirectories(Path.GetTempPath(), "ev-tests-*"))
            {
                int pid;
                if (!int.TryParse(Path.GetFileName(dir).Substring("ev-tests-".Length), out pid)) continue;
                try { System.Diagnostics.Process.GetProcessById(pid); }
                catch (ArgumentException)
                {
                    try { Directory.Delete(dir, true); } catch (Exception) { }
                }
            }
        }

        /// <summary>A fresh folder under the temp path.</summary>
        public static string NewDir(string name)
        {
            string dir = Path.Combine(Root, name);
            if (Directory.Exists(dir)) Directory.Delete(dir, true);
            Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary>
        /// A KMX21 device file (layout in the README) for whole days from <paramref name="first"/>: one line every 10 s,
        /// the energy counter rising 0.01 kWh a line (3.6 kWh an hour), the power 2 kW plus a tenth of the hour.
        /// </summary>
        public static string WriteDeviceFolder(string root, DateTime first, int days)
        {
            string dir = Path.Combine(root, Device, first.ToString("yyyyMMdd") + ".001");
            Directory.CreateDirectory(dir);
            var sb = new StringBuilder();
            sb.Append("FILE_TYPE,IND\nCHANNEL_NUM,2\nCOMPUTER_NAME,").Append(Device).Append('\n');
            sb.Append("#CH:KIND,").Append(Energy).Append(',').Append(Power).Append("\n#CH:TYPE_ID,KMX21,KMX21\n");
            decimal counter = 1000m;
            for (DateTime t = first; t < first.AddDays(days); t = t.AddSeconds(10))
            {
                sb.Append(t.ToString("yyyy/MM/dd,HH:mm:ss.fff", CultureInfo.InvariantCulture)).Append(",0,")
                  .Append(counter.ToString(CultureInfo.InvariantCulture)).Append(',')
                  .Append((2m + t.Hour / 10m).ToString(CultureInfo.InvariantCulture)).Append('\n');
                counter += 0.01m;
            }
            File.WriteAllText(Path.Combine(dir, Device + ".csv"), sb.ToString());
            return root;
        }

        /// <summary>
        /// Runs the summary as MainForm's File › New / Append does: SummaryDialog scans the folder, every channel
        /// is ticked in SelectChannelDialog, then StartSummary writes XDBFileUtil.CurrentDB.
        /// </summary>
        public static ProgressWatcher Summarize(string folder, string appendTo)
        {
            using (var dlg = appendTo == null ? new SummaryDialog(folder) : new SummaryDialog(folder, appendTo))
            using (UI.AutoAnswer(f =>
            {
                if (f is SelectChannelDialog)
                {
                    foreach (DataRow r in UI.Field<DataTable>(f, "_channelTable").Rows) r[0] = true;
                    UI.Invoke(f, "OkButton_Click");
                }
            }))
            {
                dlg.Show();
                UI.PumpUntil(() => UI.Field<System.Threading.Thread>(dlg, "_workerThread") != null
                                   && !UI.Field<System.Threading.Thread>(dlg, "_workerThread").IsAlive);
                UI.Pump(300);
                foreach (DataRow r in UI.Field<DataTable>(dlg, "_summaryDT").Rows) r[0] = true;
                UI.Invoke(dlg, "ExecButton_Click");
                Assert.Equal(DialogResult.OK, dlg.DialogResult);
                var pw = new ProgressWatcher("{0}", dlg.ProgressMaximumValue);
                dlg.StartSummary(pw);
                return pw;
            }
        }

        /// <summary>An .xdb of two days (2024/01/15-16) built from device files.</summary>
        public static string BuildXdb(string name)
        {
            string root = WriteDeviceFolder(NewDir(name + "-dev"), Start, 2);
            Summarize(root, null);
            string xdb = Path.Combine(NewDir(name), name + ".xdb");
            XDBFileUtil.CopyDB(XDBFileUtil.CurrentDB, xdb);
            return xdb;
        }

        private static string _sample;

        /// <summary>One shared two-day .xdb; each test opens its own copy.</summary>
        public static string SampleCopy(string name)
        {
            if (_sample == null || !File.Exists(_sample)) _sample = BuildXdb("sample");
            string copy = Path.Combine(NewDir(name), name + ".xdb");
            File.Copy(_sample, copy);
            return copy;
        }
    }

    /// <summary>Drives the forms the way a user's clicks would, without a user.</summary>
    internal static class UI
    {
        public static T Field<T>(object o, string name)
        {
            for (Type t = o.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo f = t.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
                if (f != null) return (T)f.GetValue(o);
            }
            throw new MissingFieldException(o.GetType().Name, name);
        }

        public static object Invoke(object o, string method, params object[] args)
        {
            if (args.Length == 0 && method.EndsWith("_Click")) args = new object[] { o, EventArgs.Empty };
            MethodInfo m = o.GetType().GetMethods(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public)
                            .Single(x => x.Name == method && x.GetParameters().Length == args.Length);
            try { return m.Invoke(o, args); }
            catch (TargetInvocationException ex) { throw ex.InnerException; }
        }

        public static void Pump(int ms)
        {
            DateTime end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end) { Application.DoEvents(); System.Threading.Thread.Sleep(10); }
        }

        public static void PumpUntil(Func<bool> done)
        {
            DateTime end = DateTime.Now.AddSeconds(60);
            while (!done())
            {
                Assert.True(DateTime.Now < end, "timed out");
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
        }

        /// <summary>Calls <paramref name="answer"/> for every form that opens (also inside modal loops) until disposed.</summary>
        public static IDisposable AutoAnswer(Action<Form> answer)
        {
            var seen = new HashSet<Form>();
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // Mono's message boxes are not listed in OpenForms; they are the active form.
                var forms = Application.OpenForms.Cast<Form>().ToList();
                if (Form.ActiveForm != null && !forms.Contains(Form.ActiveForm)) forms.Add(Form.ActiveForm);
                foreach (Form f in forms)
                {
                    if (f.Visible && seen.Add(f)) answer(f);
                }
            };
            timer.Start();
            return timer;
        }

        /// <summary>Presses the message box button that gives <paramref name="result"/>.</summary>
        public static void Press(Form box, DialogResult result)
        {
            Button b = box.Controls.OfType<Button>().FirstOrDefault(x => x.DialogResult == result)
                       ?? box.Controls.OfType<Button>().FirstOrDefault();
            if (b != null) box.BeginInvoke((MethodInvoker)delegate { b.PerformClick(); });
            else box.BeginInvoke((MethodInvoker)delegate { box.DialogResult = result; box.Close(); });
        }

        /// <summary>Closes every message box with its default button, recording its text.</summary>
        public static IDisposable CloseMessageBoxes(List<string> texts)
        {
            return AutoAnswer(f =>
            {
                if (f.GetType().Name.Contains("MessageBox"))
                {
                    texts.Add(f.Text);
                    Press(f, DialogResult.OK);
                }
            });
        }
    }
}
