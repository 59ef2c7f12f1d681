using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Resources;
using System.Threading;
using System.Windows.Forms;
using ESRemoteUtility;
using EquoDevice;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ESRemoteUtility.Tests
{
    /// <summary>One device stand-in (stubs/EquoDevice) on loopback ip:2323, the port the tool uses.</summary>
    sealed class DeviceOnLoopback : IDisposable
    {
        public readonly string Ip;
        readonly byte m_model;
        readonly string m_serial;
        TcpListener m_listener;

        public DeviceOnLoopback(string ip, byte model, string serial)
        {
            Ip = ip; m_model = model; m_serial = serial;
            Start();
        }

        public void Start()
        {
            m_listener = new TcpListener(IPAddress.Parse(Ip), 2323);
            m_listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            m_listener.Start();
            Device device = new Device(m_model, m_serial, 0, 0);
            TcpListener listener = m_listener;
            new Thread(() => device.Run(listener)) { IsBackground = true }.Start();
        }

        public void Dispose() { m_listener.Stop(); }
    }

    /// <summary>
    /// The tool's window on the test thread, as a user starts it: its folder (the test output) holds ESM\ (its ES Master)
    /// with a ComSettings.ini naming the given devices, and ESMport.ini with a free port.
    /// </summary>
    sealed class ToolSession : IDisposable
    {
        public static readonly string Dir = AppDomain.CurrentDomain.BaseDirectory;
        public readonly List<DeviceOnLoopback> Devices = new List<DeviceOnLoopback>();
        public readonly MainForm Form;
        public readonly List<string> Messages = new List<string>();
        public Func<Form, DialogResult> Answer;
        readonly System.Windows.Forms.Timer m_timer;
        readonly HashSet<Form> m_seen = new HashSet<Form>();

        public ToolSession(params object[] devices)   // ip, model, serial, ...; an ip of null: a TEST device (3 channels)
        {
            // As Program.Main does when no LANG_* marker is present and the system language is neither ja nor zh.
            Thread.CurrentThread.CurrentUICulture = CultureInfo.DefaultThreadCurrentUICulture = new CultureInfo("en");
            // ES Master would take its device list from the user's settings folder when it finds one there.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "esrt-config-" + Guid.NewGuid().ToString("N")));
            using (StreamWriter ini = new StreamWriter(Path.Combine(Dir, "ESM", "ComSettings.ini")))
            {
                for (int i = 0; i < devices.Length; i += 3)
                {
                    bool test = devices[i] == null;
                    if (!test) Devices.Add(new DeviceOnLoopback((string)devices[i], (byte)(int)devices[i + 1], (string)devices[i + 2]));
                    ini.Write("[{0:000}]\nFormat={2}\nProtocol={2}\nIPAddress={1}\nIPPort=2323\nUSBPort=1\nCHNum={3}\nCOM=1\n",
                              i / 3, devices[i] ?? "127.0.0.1", test ? 255 : 0, test ? 3 : 1);
                }
            }
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            File.WriteAllText(Path.Combine(Dir, "ESMport.ini"), "[ESM]\r\nPORT=" + port + "\r\n");

            Answer = f => DialogResult.OK;
            m_timer = new System.Windows.Forms.Timer { Interval = 50 };
            m_timer.Tick += delegate { AnswerDialogs(); };
            m_timer.Start();
            Form = new MainForm();
            SetField("restartWaitTime", 10);           // the 15 s wait for restarting devices, shortened to 1 s
            Form.Show();
            PumpUntil(() => State != "nodata" && State != "loadingState", 60, () => State + " " + string.Join(" | ", Messages));
        }

        /// <summary>The window state (thisFormStatus).</summary>
        public string State { get { return Field<object>("thisFormStatus").ToString(); } }
        public DataTable Remote { get { return Field<DataTable>("remoteExecTable"); } }
        public DataTable Disp { get { return Field<DataTable>("dispTable"); } }
        public DataTable Source { get { return Field<DataTable>("sourceTable"); } }
        public DataGridView Grid1 { get { return Field<DataGridView>("dataGridView1"); } }
        public DataGridView Grid2 { get { return Field<DataGridView>("dataGridView2"); } }

        public T Field<T>(string name)
        {
            return (T)typeof(MainForm).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(Form);
        }

        public void SetField(string name, object value)
        {
            typeof(MainForm).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(Form, value);
        }

        /// <summary>Clicks a button or menu item of the window; returns when its handler has finished.</summary>
        public void Click(string name)
        {
            object item = typeof(MainForm).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(Form);
            Button button = item as Button;
            if (button == null)
            {
                ((ToolStripItem)item).PerformClick();
                return;
            }
            // A button reacts only on the tab in front, as for a user.
            TabPage page = button.Parent as TabPage;
            if (page != null) ((TabControl)page.Parent).SelectedTab = page;
            button.PerformClick();
        }

        public object Call(string method, params object[] args)
        {
            try { return typeof(MainForm).GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(Form, args); }
            catch (TargetInvocationException e) { throw e.InnerException; }
        }

        /// <summary>Ticks the given rows of the remote execution grid, unticks the others.</summary>
        public void Tick(params int[] rows)
        {
            for (int i = 0; i < Grid2.Rows.Count; i++) Grid2.Rows[i].Cells["target"].Value = rows.Contains(i);
        }

        /// <summary>Sends the command at this index of the command box to the ticked rows.</summary>
        public void Send(int command)
        {
            Field<ComboBox>("cmbCommand").SelectedIndex = command;
            Click("btnSend");
        }

        public static string Text(string name)
        {
            return new ResourceManager("ESRemoteUtility.Properties.Resources", typeof(MainForm).Assembly).GetString(name, new CultureInfo("en"));
        }

        /// <summary>Answers every dialog the window opens (also inside its modal loops) with Answer, noting message texts.</summary>
        void AnswerDialogs()
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
            {
                if (f == Form || !f.Visible || !m_seen.Add(f)) continue;
                DialogResult result = Answer(f);
                FieldInfo text = f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
                if (text != null) Messages.Add((string)text.GetValue(f));
                if (result != DialogResult.None) f.DialogResult = result;
            }
        }

        public static void PumpUntil(Func<bool> done, int seconds = 30, Func<string> what = null)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!done())
            {
                Assert.True(DateTime.Now < end, "timed out " + (what == null ? "" : what()));
                Application.DoEvents();
                Thread.Sleep(20);
            }
        }

        /// <summary>Status update of every row, so that a test starts from the devices' present state.</summary>
        public void Refresh()
        {
            Tick(Enumerable.Range(0, Grid2.Rows.Count).ToArray());
            Click("btnUpdateStatus");
        }

        public void Dispose()
        {
            Answer = f => DialogResult.Yes;
            if (!Form.IsDisposed) Form.Close();
            m_timer.Stop();
            m_timer.Dispose();
            foreach (DeviceOnLoopback d in Devices) d.Dispose();
        }
    }
}
