using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace ESRemoteUtility.Tests
{
    /// <summary>The window starts its own ES Master, lists the devices that ES Master connected, and stops it on closing.</summary>
    public class StartTests
    {
        [Fact]
        public void Window_starts_its_ES_Master_lists_its_devices_and_closing_stops_it()
        {
            Process esm;
            using (ToolSession tool = new ToolSession("127.0.0.60", 0x61, "20240060", "127.0.0.61", 0x60, "20240061"))
            {
                Assert.Equal("remoteExecTabActive", tool.State);
                esm = tool.Field<Process>("m_esmProcess");
                Assert.NotNull(esm);
                Assert.False(esm.HasExited, "ES Master running");
                // The Toolhelp snapshot (stubs/winapi/toolhelp.c) sees it as this process's ESMaster.exe.
                Assert.True((bool)tool.Call("ChkExistChildProcess"));

                Assert.Equal(2, tool.Remote.Rows.Count);
                Assert.Equal(new[] { "20240060", "20240061" }, tool.Remote.Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Serial_No"]));
                Assert.Equal(new[] { "127.0.0.60", "127.0.0.61" }, tool.Remote.Rows.Cast<System.Data.DataRow>().Select(r => (string)r["IP_Address"]));
                // Each listed device was read at once: both monitor, the parameter grid holds their rows.
                Assert.All(tool.Remote.Rows.Cast<System.Data.DataRow>(), r => Assert.Equal(ToolSession.Text("IDS_EQUO_STATUS_MONITOR"), r["Status"]));
                Assert.Equal("30.0", tool.Disp.Rows[0]["Alarm1_Upper_Limit"]);
                Assert.Equal(2, tool.Grid2.Rows.Count);
                // On the parameter tab, what the DPX21 lacks (a second alarm) is grey and locked; the THX21's is not.
                tool.Field<TabControl>("tabControl1").SelectedIndex = 1;
                Application.DoEvents();
                Assert.Equal(System.Drawing.Color.DarkGray, tool.Grid1.Rows[0].Cells["set_alarm2UpperLimit"].Style.BackColor);
                Assert.True(tool.Grid1.Rows[0].Cells["set_alarm2UpperLimit"].ReadOnly);
                Assert.False(tool.Grid1.Rows[1].Cells["set_alarm2UpperLimit"].ReadOnly);

                // Closing asks first; "No" keeps the window and its ES Master.
                tool.Answer = f => DialogResult.No;
                tool.Form.Close();
                Assert.False(tool.Form.IsDisposed, "window kept");
                Assert.Contains(ToolSession.Text("MSG_FRMMAIN_END_CHECK"), tool.Messages);
                Assert.False(esm.HasExited, "ES Master kept");
            }
            Assert.True(esm.WaitForExit(5000));
        }
    }
}
