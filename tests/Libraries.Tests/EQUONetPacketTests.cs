/*
 * Tests the EQUO packet text form and the TCP client against a device played by a background task
 * on a loopback listener. The first test builds a command, turns it into text with ToStringData
 * and parses it back with EQUOCommandParser. The other two each open a TcpListener, start a device
 * task that accepts one connection, then connect an EQUOClient from the test thread. In the second
 * test the device parses one command line and answers with a response. In the third it sends an
 * unfinished message and closes, and the blocking read must end in an error.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using EQUO.Net;
using EQUO.Net.Packet;
using Xunit;

namespace Libraries.Tests
{
    public class EQUONetPacketTests
    {
        [Fact]
        public void CommandTextParsesBackToTheSameCommand()
        {
            // Parameter number 7 and four data bytes, each of which must survive the round trip
            // unchanged.
            var cmd = new EQUOCommandS_W(0, 7, new byte[] { 0, 0, 1, 0x2C });
            var parsed = (EQUOCommandS_W)EQUOCommandParser.Parse(cmd.ToStringData());
            Assert.Equal(EQUOCommandS_W.COMMAND_CODE, parsed.CommandCode);
            Assert.Equal(7, parsed.ParamNo);
            Assert.Equal(new byte[] { 0, 0, 1, 0x2C }, parsed.Data);
        }

        [Fact]
        public void ClientSendsACommandAndReadsTheDeviceResponse()
        {
            // Port 0 lets the system choose a free port, which is read back from LocalEndpoint
            // before the client needs it.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            // The device runs on a pool thread because AcceptTcpClient blocks until the client
            // connects.
            var device = Task.Run(() =>
            {
                using (var peer = listener.AcceptTcpClient())
                using (var reader = new StreamReader(peer.GetStream(), Encoding.ASCII))
                {
                    // ReadLine needs the client's command to end with a line break; the parsed
                    // command is returned so its type can be checked once the client is done.
                    var received = EQUOCommandParser.Parse(reader.ReadLine());
                    // The reply is ended with CRLF so the client can tell where the response
                    // stops.
                    var reply = new EQUOResponceS_RS(0, 0, 0x1100, 1, 42, 1, 0).ToStringData() + "\r\n";
                    var bytes = Encoding.ASCII.GetBytes(reply);
                    peer.GetStream().Write(bytes, 0, bytes.Length);
                    return received;
                }
            });
            try
            {
                var client = new EQUOClient("127.0.0.1", port);
                client.Connect(2000);
                client.SendCommand(new EQUOCommandS_RS());
                var res = (EQUOResponceS_RS)client.RecvResponce(5000);
                client.Disconnect();

                // Result waits for the device task, so a failure there surfaces here as an
                // AggregateException.
                Assert.IsType<EQUOCommandS_RS>(device.Result);
                Assert.Equal(1, res.Status);
                Assert.Equal(42, res.DataCount);
                Assert.Equal(0x1100, res.ErrorCode);
            }
            finally { listener.Stop(); }
        }

        [Fact]
        public void ReceiveEndsWithAnErrorWhenTheDeviceClosesTheConnection()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            var device = Task.Run(() =>
            {
                var peer = listener.AcceptTcpClient();
                // Only part of a message, with no line end, so no full response can be built from
                // it.
                var half = Encoding.ASCII.GetBytes("0102");
                peer.GetStream().Write(half, 0, half.Length);
                peer.Close();
            });
            try
            {
                var client = new EQUOClient("127.0.0.1", port);
                client.Connect(2000);
                // Waiting makes sure the peer has written and closed before the read starts.
                device.Wait();
                // Without a timeout only the closed connection can end the read.
                var recv = Task.Run(() => client.RecvResponce(-1));
                // The 4 s delay bounds the wait: if it wins, the test fails instead of hanging on
                // a read that never ends.
                Assert.True(Task.WhenAny(recv, Task.Delay(4000)).Result == recv,
                    "RecvResponce did not end after the device closed the connection");
                // Wait wraps the task's exception in an AggregateException; the inner one must be
                // an IOException.
                var e = Assert.Throws<AggregateException>(() => recv.Wait());
                Assert.IsType<IOException>(e.InnerException);
            }
            finally { listener.Stop(); }
        }
    }
}
