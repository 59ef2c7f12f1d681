/*
 * Tests EPCControl against an EquoDevice Device served on a loopback listener that each test
 * creates and disposes. A test builds a DeviceOnLoopback with a model byte and an optional alarm
 * byte, and gets an EPCControl for its address. It sends commands through ExecuteSelect or
 * ParameterSet, then calls UpDated and checks the status, alarm, time gap and parameters that come
 * back. One test sets the device clock directly over an EQUOClient, and another connects to a port
 * with no listener to check the communication error text in each UI culture.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using EQUO.Net;
using EQUO.Net.Packet;
using ESRemoteEpcIF;
using EquoDevice;
using Xunit;

namespace ESRemoteEpcIF.Tests
{
    // Hosts the device stand-in (stubs/EquoDevice) on a free loopback port for one test.
    sealed class DeviceOnLoopback : IDisposable
    {
        public const string Host = "127.0.0.41";
        readonly TcpListener m_listener;
        public readonly int Port;

        public DeviceOnLoopback(byte model, byte alarm = 0)
        {
            // Port 0 lets the system pick a free port, so tests never share or collide on a fixed
            // one.
            m_listener = new TcpListener(IPAddress.Parse(Host), 0);
            m_listener.Start();
            // The chosen port is known only once Start has bound the socket, so it is read back
            // from LocalEndpoint.
            Port = ((IPEndPoint)m_listener.LocalEndpoint).Port;
            Device device = new Device(model, "20240001", alarm, 0);
            // The device loop runs on a background thread, so a thread still inside device.Run
            // cannot keep the test process alive.
            new Thread(() => device.Run(m_listener)) { IsBackground = true }.Start();
        }

        /// <summary>
        /// Each call returns a new EPCControl for this device's address and port.
        /// </summary>
        public EPCControl Control() { return new EPCControl(Host, Port); }

        /// <summary>
        /// Stopping the listener releases the port; the device thread is not joined.
        /// </summary>
        public void Dispose() { m_listener.Stop(); }
    }

    public class EPCControlTests
    {
        [Fact]
        public void UpDatedReadsModelStatusTimeAndParameters()
        {
            using (var device = new DeviceOnLoopback(0x63))
            {
                EPCControl epc = device.Control();
                // Every getter below is checked only after UpDated, which reads the device's state
                // over the connection.
                epc.UpDated();
                Assert.Equal(EpcModelId.CTX21, epc.ModelID);
                Assert.Equal(EpcModeStatus.MONITOR, epc.GetStatusAct());
                Assert.Equal(EpcAlarmStatus.OFF, epc.GetStatusAlarm());
                // The gap is in milliseconds, so 0 to 2000 accepts a device clock up to 2 s away
                // from the PC's.
                Assert.InRange(epc.GetTimeGap(), 0, 2000);
                // 1-based on the device, 0-based for the caller; hh<<8|mm as text; seconds as minutes.seconds.
                Assert.Equal(0m, epc.GetData("Applicable_Circuit"));
                Assert.Equal(200m, epc.GetData("Measurement_Target_Voltage"));
                Assert.Equal("09:00", epc.GetData("Start_Time"));
                Assert.Equal("1.00", epc.GetData("Elapsed_Time"));
            }
        }

        [Fact]
        public void ExecuteSelectStartsRecordingAndClearsTheAlarm()
        {
            using (var device = new DeviceOnLoopback(0x61, alarm: 1))
            {
                EPCControl epc = device.Control();
                // Both commands go out before a single UpDated, so the read shows their combined
                // effect: REC, and the alarm raised at construction cleared.
                epc.ExecuteSelect(Command.START_RECORDING, 0);
                epc.ExecuteSelect(Command.CLEAR_ALARM, 0);
                epc.UpDated();
                Assert.Equal(EpcModeStatus.REC, epc.GetStatusAct());
                Assert.Equal(EpcAlarmStatus.OFF, epc.GetStatusAlarm());
            }
        }

        [Fact]
        public void ExecuteSelectSkipsRecordingWhileTheDeviceIsInSettingMode()
        {
            using (var device = new DeviceOnLoopback(0x61))
            {
                EPCControl epc = device.Control();
                // SETTING_CHANGE puts the device in setting mode; START_RECORDING then returns
                // without throwing, and the status stays SETTING_COM.
                epc.ExecuteSelect(Command.CHANGE_KMX_MODE, (int)EpcModeType.SETTING_CHANGE);
                epc.ExecuteSelect(Command.START_RECORDING, 0);
                epc.UpDated();
                Assert.Equal(EpcModeStatus.SETTING_COM, epc.GetStatusAct());
            }
        }

        [Fact]
        public void TimeAdjustmentSetsTheDeviceClockUnlessRecording()
        {
            using (var device = new DeviceOnLoopback(0x60))
            {
                // The clock is set 3 hours back directly over EQUOClient, bypassing EPCControl;
                // RecvResponce waits up to 5000 ms for the reply before disconnecting.
                var client = new EQUOClient(DeviceOnLoopback.Host, device.Port);
                client.Connect(1000);
                client.SendCommand(new EQUOCommandS_RTCW(DateTime.Now.AddHours(-3)));
                client.RecvResponce(5000);
                client.Disconnect();

                EPCControl epc = device.Control();
                epc.ExecuteSelect(Command.START_RECORDING, 0);
                // While recording, TIME_ADJUSTMENT leaves the clock alone: the 3-hour lag
                // (10,800,000 ms) stays above the 3,600,000 ms bound.
                epc.ExecuteSelect(Command.TIME_ADJUSTMENT, 0);
                epc.UpDated();
                Assert.True(epc.GetTimeGap() > 3600 * 1000);

                epc.ExecuteSelect(Command.STOP_RECORDING, 0);
                // Once recording stops, the same command brings the clock back within 2 s.
                epc.ExecuteSelect(Command.TIME_ADJUSTMENT, 0);
                epc.UpDated();
                Assert.InRange(epc.GetTimeGap(), 0, 2000);
            }
        }

        [Fact]
        public void ExecuteSelectRejectsACommandItDoesNotRun()
        {
            using (var device = new DeviceOnLoopback(0x61))
            {
                var ex = Assert.Throws<ESRemoteException>(() => device.Control().ExecuteSelect(Command.NONE, 0));
                // TextOf reads the expected text in the current UI culture, so the comparison
                // holds whatever culture the test runs in.
                Assert.Equal(TextOf("EXC_EPCCONTROL_EXEC_ERR"), ex.Message);
            }
        }

        [Fact]
        public void ParameterSetWritesValuesThatUpDatedReadsBack()
        {
            using (var device = new DeviceOnLoopback(0x61))
            {
                EPCControl epc = device.Control();
                // Values are decimals, and GetData returns them as decimals, so Assert.Equal
                // compares 12.5m with 12.5m.
                epc.ParameterSet(new Dictionary<string, object> {
                    { "Alarm1_Upper_Limit", 12.5m }, { "Alarm1_Lower_Limit", -3.5m }, { "Measurement_Cycle", 7m } });
                epc.UpDated();
                Assert.Equal(12.5m, epc.GetData("Alarm1_Upper_Limit"));
                Assert.Equal(-3.5m, epc.GetData("Alarm1_Lower_Limit"));
                Assert.Equal(7m, epc.GetData("Measurement_Cycle"));
                // The closing restart leaves the setting mode ParameterSet entered.
                Assert.Equal(EpcModeStatus.MONITOR, epc.GetStatusAct());
            }
        }

        // 005 compares the message with its own IDS_EQUO_ERROR_COM, culture by culture.
        [Theory]
        [InlineData("ja", "通信エラーが発生しました")]
        [InlineData("en", "A communication error occurred")]
        [InlineData("zh-CHS", "发生通信错误")]
        public void NoDeviceAtTheAddressGivesTheCommunicationError(string culture, string text)
        {
            // Binding and then stopping a listener yields a port that was free and now has nobody
            // listening, so the connection is refused.
            var probe = new TcpListener(IPAddress.Parse(DeviceOnLoopback.Host), 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            // The UI culture is swapped for the expected language and restored in finally, so
            // later tests on this thread keep their culture.
            CultureInfo saved = Thread.CurrentThread.CurrentUICulture;
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(culture);
            try
            {
                var ex = Assert.Throws<ESRemoteException>(() => new EPCControl(DeviceOnLoopback.Host, port).UpDated());
                Assert.Equal(text, ex.Message);
            }
            finally
            {
                Thread.CurrentThread.CurrentUICulture = saved;
            }
        }

        static string TextOf(string name)
        {
            // GetString(name) with no culture argument resolves in the thread's CurrentUICulture.
            return new System.Resources.ResourceManager("ESRemoteEpcIF.Properties.Resources", typeof(EPCControl).Assembly).GetString(name);
        }
    }
}
