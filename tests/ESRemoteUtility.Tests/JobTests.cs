using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ESRemoteEpcIF;
using Xunit;

namespace ESRemoteUtility.Tests
{
    /// <summary>One window for the job tests, with a DPX21 and a THX21 stand-in.</summary>
    public sealed class ToolFixture : IDisposable
    {
        /// <summary>
        /// Arguments come in triples of ip, model and serial; the ToolSession constructor returns
        /// only once the window has left its loading states.
        /// </summary>
        internal readonly ToolSession Tool = new ToolSession("127.0.0.62", 0x61, "20240062", "127.0.0.63", 0x60, "20240063");
        public void Dispose() { Tool.Dispose(); }
    }

    /// <summary>The buttons and menus of the window, against the device stand-ins.</summary>
    public class JobTests : IClassFixture<ToolFixture>
    {
        /// <summary>
        /// Indexes into cmbCommand; the KMX mode change later uses index 8.
        /// </summary>
        const int START = 1, STOP = 2;     // cmbCommand items
        readonly ToolSession tool;

        public JobTests(ToolFixture fixture)
        {
            tool = fixture.Tool;
            // Resets any Answer a previous test left in the shared session, so confirmations are
            // answered Yes.
            tool.Answer = f => DialogResult.Yes;
            tool.Refresh();
            // Cleared after Refresh so that Messages holds only the texts this test causes.
            tool.Messages.Clear();
        }

        /// <summary>
        /// Talks to a device on 2323, the port DeviceOnLoopback listens on, without going through
        /// the window.
        /// </summary>
        static EPCControl Device(string ip) { return new EPCControl(ip, 2323); }

        /// <summary>
        /// The Status column holds localized text, so tests compare it with the "en" resource
        /// strings that ToolSession sets.
        /// </summary>
        string Status(int row) { return (string)tool.Remote.Rows[row]["Status"]; }

        [Fact]
        public void Status_update_reads_the_ticked_devices_only()
        {
            // Both devices record, but only row 0 is ticked: row 0 turns REC while row 1 keeps
            // MONITOR from the constructor's Refresh. The finally block stops both.
            Device("127.0.0.62").ExecuteSelect(Command.START_RECORDING, 0);
            Device("127.0.0.63").ExecuteSelect(Command.START_RECORDING, 0);
            try
            {
                tool.Tick(0);
                tool.Click("btnUpdateStatus");
                Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_REC"), Status(0));
                Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_MONITOR"), Status(1));
                // The button text returns to its normal label once the update has finished.
                Assert.Equal(ToolSession.Text("IDS_FRM_MAIN_BTN_STATUS_UPDATE"), tool.Field<Button>("btnUpdateStatus").Text);
            }
            finally
            {
                Device("127.0.0.62").ExecuteSelect(Command.STOP_RECORDING, 0);
                Device("127.0.0.63").ExecuteSelect(Command.STOP_RECORDING, 0);
            }
        }

        [Fact]
        public void Select_all_and_clear_all_tick_and_untick_every_row()
        {
            // Ticking one row first gives Select all a mixed starting grid.
            tool.Tick(1);
            tool.Click("btnSelectAll");
            Assert.All(tool.Grid2.Rows.Cast<DataGridViewRow>(), r => Assert.Equal(true, r.Cells["target"].Value));
            tool.Click("btnCancelAll");
            Assert.All(tool.Grid2.Rows.Cast<DataGridViewRow>(), r => Assert.Equal(false, r.Cells["target"].Value));
        }

        [Fact]
        public void Start_and_stop_recording_commands_show_in_the_next_status()
        {
            tool.Tick(0, 1);
            tool.Send(START);
            // The confirmation before sending was shown and answered Yes.
            Assert.Contains(ToolSession.Text("MSG_FRMMAIN_BTN_COMMAND_CHECK"), tool.Messages);
            Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_REC"), Status(0));
            Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_REC"), Status(1));
            // Checks the device itself, not only the grid row.
            Assert.Equal(EpcModeStatus.REC, StatusOf("127.0.0.63"));

            tool.Send(STOP);
            Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_MONITOR"), Status(0));
            Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_MONITOR"), Status(1));
            Assert.Equal(EpcModeStatus.MONITOR, StatusOf("127.0.0.63"));
        }

        static EpcModeStatus StatusOf(string ip)
        {
            EPCControl device = Device(ip);
            device.UpDated();
            return device.GetStatusAct();
        }

        [Fact]
        public void Auto_time_adjustment_sets_the_clocks_after_a_command()
        {
            // The THX21's clock runs 5 minutes ahead.
            EQUO.Net.EQUOClient client = new EQUO.Net.EQUOClient("127.0.0.63", 2323);
            client.Connect(1000);
            client.ExecuteCommand(new EQUO.Net.Packet.EQUOCommandS_RTCW(DateTime.Now.AddMinutes(5)));
            client.Disconnect();
            // The refresh reads the new lag, so row 1 shows the incorrect-time text before auto
            // adjustment is turned on.
            tool.Refresh();
            Assert.Equal(ToolSession.Text("IDS_EQUO_TIME_INCORRECT"), tool.Remote.Rows[1]["Check_Time_Lag"]);

            ToolStripMenuItem auto = tool.Field<ToolStripMenuItem>("tsmiAutoTimeAdjustment");
            // The menu item toggles; the click in finally turns it off again, so later tests do
            // not adjust clocks.
            auto.PerformClick();
            try
            {
                Assert.True(auto.Checked);
                tool.Tick(1);
                tool.Send(START);
                tool.Send(STOP);
            }
            finally
            {
                auto.PerformClick();
            }
            Assert.Equal(ToolSession.Text("IDS_EQUO_TIME_CORRECT"), tool.Remote.Rows[1]["Check_Time_Lag"]);
            EPCControl device = Device("127.0.0.63");
            device.UpDated();
            Assert.True(device.GetTimeGap() < 2000);
        }

        [Fact]
        public void A_device_that_cannot_take_the_command_is_listed_and_skipped()
        {
            Device("127.0.0.62").ExecuteSelect(Command.START_RECORDING, 0);
            tool.Refresh();
            List<string> listed = new List<string>();
            // The lambda captures this local, so setting it later changes the reply given to the
            // next ErrDialog.
            DialogResult answer = DialogResult.Cancel;
            tool.Answer = f =>
            {
                // ErrDialog lists the devices that cannot take the command, with the device name
                // in the first cell.
                if (f is ErrDialog)
                {
                    DataGridView grid = f.Controls.OfType<DataGridView>().Single();
                    listed.AddRange(grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value.ToString()));
                    return answer;
                }
                return DialogResult.Yes;
            };

            // Stop recording: the monitoring THX21 cannot take it. Cancel in the dialog sends nothing.
            tool.Tick(0, 1);
            tool.Send(STOP);
            // Only row 1 is listed, and Cancel sends nothing, so row 0 is still recording.
            Assert.Equal(new[] { (string)tool.Remote.Rows[1]["Device_Name"] }, listed);
            Assert.Equal(EpcModeStatus.REC, StatusOf("127.0.0.62"));

            // OK sends it to the others.
            answer = DialogResult.OK;
            tool.Send(STOP);
            // The second send lists row 1 again, bringing the total to 2 names.
            Assert.Equal(2, listed.Count);
            Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_MONITOR"), Status(0));
            Assert.Equal(EpcModeStatus.MONITOR, StatusOf("127.0.0.62"));
        }

        [Fact]
        public void Read_settings_fills_the_parameter_grid_and_greys_what_the_model_lacks()
        {
            // The value is set directly on the device before the read; the finally block writes 30
            // back.
            Device("127.0.0.62").ParameterSet(new Dictionary<string, object> { { "Alarm1_Upper_Limit", 12.5m } });
            try
            {
                tool.Click("btnReadSettings");
                Assert.Equal("12.5", tool.Disp.Rows[0]["Alarm1_Upper_Limit"]);
                Assert.Equal("12.5", tool.Source.Rows[0]["Alarm1_Upper_Limit"]);
                // Row 1's second alarm limit comes back as text with one decimal place.
                Assert.Equal("80.0", tool.Disp.Rows[1]["Alarm2_Upper_Limit"]);
                // The DPX21 has no second alarm; the THX21 has.
                Assert.True(tool.Grid1.Rows[0].Cells["set_alarm2UpperLimit"].ReadOnly);
                Assert.Equal(Color.DarkGray, tool.Grid1.Rows[0].Cells["set_alarm2UpperLimit"].Style.BackColor);
                Assert.False(tool.Grid1.Rows[1].Cells["set_alarm2UpperLimit"].ReadOnly);
                Assert.Equal(ToolSession.Text("IDS_FRM_MAIN_BTN_READ_SETTING"), tool.Field<Button>("btnReadSettings").Text);
            }
            finally
            {
                Device("127.0.0.62").ParameterSet(new Dictionary<string, object> { { "Alarm1_Upper_Limit", 30m } });
            }
        }

        [Fact]
        public void A_written_setting_is_read_back_from_the_device_and_a_failed_write_is_reported()
        {
            tool.Click("btnReadSettings");
            // Editing the grid cell updates Disp, the table behind the grid.
            tool.Grid1["set_alarm1UpperLimit", 0].Value = "25.5";
            Assert.Equal("25.5", tool.Disp.Rows[0]["Alarm1_Upper_Limit"]);
            tool.Click("btnWriteSettings");
            Assert.Contains(ToolSession.Text("MSG_FRMMAIN_BTN_SETWRITE_CHECK"), tool.Messages);
            Assert.Contains(ToolSession.Text("MSG_FRMMAIN_BTN_SETWRITE"), tool.Messages);
            EPCControl device = Device("127.0.0.62");
            device.UpDated();
            Assert.Equal(25.5m, device.GetData("Alarm1_Upper_Limit"));
            // Restores 30 directly on the device before the second half of the test.
            device.ParameterSet(new Dictionary<string, object> { { "Alarm1_Upper_Limit", 30m } });

            // The THX21 goes away before the write: the write error is reported, not "written".
            tool.Messages.Clear();
            tool.Grid1["set_alarm1UpperLimit", 1].Value = "20.0";
            // Stopping the listener makes the write to row 1 fail; Start in finally listens on
            // 2323 again with ReuseAddress.
            tool.Devices[1].Dispose();
            try
            {
                tool.Click("btnWriteSettings");
            }
            finally
            {
                tool.Devices[1].Start();
            }
            Assert.Contains(ToolSession.Text("MSG_FRMMAIN_BTN_SETWRITE_ERR"), tool.Messages);
            Assert.DoesNotContain(ToolSession.Text("MSG_FRMMAIN_BTN_SETWRITE"), tool.Messages);
            Assert.Equal(ToolSession.Text("IDS_EQUO_ERROR_COM"), tool.Remote.Rows[1]["Error_Status"]);
        }

        /// <summary>Fills the file name into the save/open dialog the window shows, and presses its button.</summary>
        Func<Form, DialogResult> ChooseFile(string dialogField, string path)
        {
            // Forms with msgbox_text are message boxes and get Yes. Any other form is taken as the
            // file dialog: the path goes into its private file name box and its button is clicked.
            // None keeps DialogResult unset so the dialog closes itself.
            return f =>
            {
                if (f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic) != null) return DialogResult.Yes;
                FileDialog dialog = tool.Field<FileDialog>(dialogField);
                BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic;
                ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog)).Text = path;
                ((Button)typeof(FileDialog).GetField("openSaveButton", flags).GetValue(dialog)).PerformClick();
                return DialogResult.None;
            };
        }

        [Fact]
        public void Saved_settings_load_back_the_same_values()
        {
            tool.Click("btnReadSettings");
            // A unique temporary file, deleted in finally.
            string file = Path.Combine(Path.GetTempPath(), "esrt-" + Guid.NewGuid().ToString("N") + ".csv");
            try
            {
                tool.Answer = ChooseFile("saveFileDialog1", file);
                tool.Click("tsmiSaveSettings");
                Assert.Contains(ToolSession.Text("MSG_FRMMAIN_MNU_SAVE_DONE"), tool.Messages);
                // The first line of the file ends with the tool name and format version.
                Assert.EndsWith(",REMOTE_SETTING_TOOL_ES,1.1", File.ReadAllLines(file)[0]);

                // Both values are changed after saving, so the load has to put back -10.0 and the
                // read cycle.
                tool.Disp.Rows[0]["Alarm1_Lower_Limit"] = "-20.0";
                tool.Disp.Rows[1]["Measurement_Cycle"] = tool.Field<DataGridViewComboBoxColumn>("set_measurementCycle").Items[5];
                tool.Answer = ChooseFile("openFileDialog1", file);
                tool.Click("tsmiLoadSettings");
                Assert.Contains(ToolSession.Text("MSG_FRMMAIN_MNU_LOAD_DONE"), tool.Messages);
                Assert.Equal("-10.0", tool.Disp.Rows[0]["Alarm1_Lower_Limit"]);
                // The loaded cycle equals Source, the value last read from the device.
                Assert.Equal(tool.Source.Rows[1]["Measurement_Cycle"], tool.Disp.Rows[1]["Measurement_Cycle"]);
                // Values equal to what the devices hold count as unchanged: nothing to write.
                tool.Messages.Clear();
                tool.Click("btnWriteSettings");
                // The only message is the nothing-to-write one.
                Assert.Equal(new[] { ToolSession.Text("MSG_FRMMAIN_BTN_SETWRITE_NONE") }, tool.Messages);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void Exit_is_refused_while_busy()
        {
            // The Windows Forms timer fires from the message loop that btnUpdateStatus's handler
            // pumps, so Close arrives while the update is running. The window refuses it with
            // MSG_FRMMAIN_END_ERR and is not disposed.
            Timer closeSoon = new Timer { Interval = 10 };
            closeSoon.Tick += delegate { closeSoon.Stop(); tool.Form.Close(); };
            tool.Tick(0, 1);
            closeSoon.Start();
            tool.Click("btnUpdateStatus");
            closeSoon.Dispose();
            Assert.Contains(ToolSession.Text("MSG_FRMMAIN_END_ERR"), tool.Messages);
            Assert.False(tool.Form.IsDisposed);
        }
    }

    /// <summary>The KMX mode change, in a window of its own with a DPX21, a KMX21 and a TEST device.</summary>
    public class KmxModeTests
    {
        [Fact]
        public void The_KMX_mode_change_takes_the_mode_chosen_in_its_dialog()
        {
            // A null ip adds a TEST row with 3 channels and no device listener; 0xFF and the null
            // serial go unused.
            using (ToolSession tool = new ToolSession("127.0.0.65", 0x61, "20240065", "127.0.0.67", 0x62, "20240067", null, 0xFF, null))
            {
                DeviceOnLoopback kmx = tool.Devices[1];
                tool.Answer = f => DialogResult.Yes;
                tool.Refresh();
                List<string> targets = new List<string>();
                int mode = (int)EpcModeType.SETTING_CHANGE;
                tool.Answer = f =>
                {
                    // Other dialogs get Yes. KmxChangeModeDlg records its IP cells and picks the
                    // list index equal to the current mode value.
                    if (!(f is KmxChangeModeDlg)) return DialogResult.Yes;
                    DataGridView grid = f.Controls.OfType<DataGridView>().Single();
                    targets.AddRange(grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells[2].Value));
                    f.Controls.OfType<ComboBox>().Single().SelectedIndex = mode;
                    return DialogResult.OK;
                };
                // The TEST row has no address to read, so it shows "--".
                Assert.Equal("--", tool.Remote.Rows[2]["IP_Address"]);   // the TEST row, not read
                tool.Tick(0, 1, 2);
                tool.Send(8);
                Assert.Equal(new[] { kmx.Ip }, targets);      // the DPX21 row and the TEST row are no KMX21
                Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_KM_SETTINGS"), tool.Remote.Rows[1]["Status"]);
                EPCControl device = new EPCControl(kmx.Ip, 2323);
                device.UpDated();
                Assert.Equal(EpcModeStatus.KM_SETTINGS, device.GetStatusAct());

                // The lambda reads mode when the dialog opens, so the second send switches the
                // device back to NORMAL.
                mode = (int)EpcModeType.NORMAL;
                tool.Send(8);
                Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_MONITOR"), tool.Remote.Rows[1]["Status"]);
            }
        }
    }
}
