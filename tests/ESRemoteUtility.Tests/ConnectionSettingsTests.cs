using System;
using System.Diagnostics;
using System.Reflection;
using Xunit;

namespace ESRemoteUtility.Tests
{
    /// <summary>Connection settings opens ES Master's client settings through window messages between the two programs.</summary>
    public class ConnectionSettingsTests
    {
        [Fact]
        public void Connection_settings_opens_ES_Masters_client_settings_and_lists_a_device_added_there()
        {
            // The client settings propose 127.0.0.1 (ES Master's IPAddress setting) for a new device.
            using (DeviceOnLoopback added = new DeviceOnLoopback("127.0.0.1", 0x61, "20240001"))
            using (ToolSession tool = new ToolSession("127.0.0.64", 0x60, "20240064"))
            {
                tool.Click("tsmiConnectionSettings");
                Assert.True(tool.Field<bool>("m_blnCall"), "ES Master answered 0x8136");
                Assert.Equal("remoteExecTabActive", tool.State);

                // ES Master's windows (Japanese: no language marker in its folder): Add, then OK for the proposed device.
                ClickWindow("追加");
                ClickWindow("OK");
                ToolSession.PumpUntil(() => FindWindow("接続機器設定") == IntPtr.Zero, 30, () => "device dialog still open");
                Assert.Equal(1, tool.Remote.Rows.Count);
                // Closing the client settings makes the tool read ES Master's devices again.
                ClickWindow("閉じる");
                ToolSession.PumpUntil(() => tool.Remote.Rows.Count == 2 && tool.State == "remoteExecTabActive", 60, () => tool.State);
                Assert.Equal("127.0.0.1", tool.Remote.Rows[1]["IP_Address"]);
                Assert.Equal("20240001", tool.Remote.Rows[1]["Serial_No"]);
            }
        }

        /// <summary>The window of that title, through the tool's own FindWindow (served by stubs/winapi on the X display).</summary>
        static IntPtr FindWindow(string title)
        {
            return (IntPtr)typeof(MainForm).GetMethod("FindWindow", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { null, title });
        }

        /// <summary>Clicks the window of that title as a user does.</summary>
        static void ClickWindow(string title)
        {
            IntPtr hwnd = IntPtr.Zero;
            ToolSession.PumpUntil(() => (hwnd = FindWindow(title)) != IntPtr.Zero, 30, () => title);
            Process.Start("xdotool", "mousemove --window " + hwnd + " 5 5 click 1").WaitForExit();
        }
    }
}
