Imports Xunit

''' <summary>
''' One ES Master for the tests below: ComSettings.ini lists a TEST device (4 channels) and a device
''' stand-in (CTX21, one channel in use) on 127.0.0.50.
''' </summary>
Public Class EsmFixture
    Implements IDisposable

    Public Const DeviceIP As String = "127.0.0.50"
    Public ReadOnly Host As EsmHost

    Public Sub New()
        Dim devPort As Integer = EsmHost.FreePort(DeviceIP)
        Host = New EsmHost(String.Join(vbCrLf, {
            "[000]", "Format=255", "Protocol=255", "IPAddress=127.0.0.1", "IPPort=2323", "USBPort=1", "CHNum=4", "COM=1",
            "[001]", "Format=0", "Protocol=0", "IPAddress=" & DeviceIP, "IPPort=" & devPort, "USBPort=1", "CHNum=1", "COM=1", ""}))
        Try
            Host.StartDevice(DeviceIP, devPort, "CTX21", "20240001")
            Host.StartEsm(2)
        Catch
            Host.Dispose()
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Dispose()
    End Sub
End Class

Public Class ESMasterTests
    Implements IClassFixture(Of EsmFixture)

    Private ReadOnly Esm As EsmHost

    Public Sub New(fixture As EsmFixture)
        Esm = fixture.Host
    End Sub

    <Fact>
    Public Sub StartsConnectsItsDevicesAndListsThem()
        Assert.StartsWith("*IDN ", Esm.Ask("*IDN?"))
        Assert.Contains(",ESM,", Esm.Ask("*IDN?"))
        Assert.Equal(":INFO:DEV 2", Esm.Ask(":INFO:DEV?"))
        ' NWNo, name, format, protocol, address, port, USB port, channels (hex), COM, serial
        Assert.Equal(":DEVINFO DEV1 1 TEST_1 FF FF 127.0.0.1 913 1 4 1 TEST_1", Esm.Ask(":DEVINFO DEV1?"))
        Dim dev2 As String() = Esm.Ask(":DEVINFO DEV2?").Split(" "c)
        Assert.Equal({":DEVINFO", "DEV2", "2", "CTX21_050", "0", "0", EsmFixture.DeviceIP}, dev2.Take(7).ToArray())
        Assert.Equal("20240001", dev2(11))
        ' 4 TEST channels, then the stand-in's channel: CTX21 with one channel in use is Did 192.
        Assert.Equal(":INFO:CH 5", Esm.Ask(":INFO:CH?"))
        Assert.Equal(":CHINFO CH1 FF 0 0 ""TEST_1-1"" 0", Esm.Ask(":CHINFO CH1?"))
        Assert.Equal(":CHINFO CH5 C0 0 0 ""CTX21_050-1"" 0", Esm.Ask(":CHINFO CH5?"))
    End Sub

    <Fact>
    Public Sub MeasuresRowsOfEveryChannel()
        Esm.Tell(":DATA:SAMP 1S")
        Esm.AskBinary(":MEAS:OUTP:CLR?")
        Esm.Tell(":MEAS:START")
        Threading.Thread.Sleep(3500)
        Dim rows As Byte() = Esm.AskBinary(":MEAS:OUTP:ACK?")
        Esm.Tell(":MEAS:STOP")

        ' A row is 5 channels x (4-byte value + header byte + alarm byte).
        Assert.True(rows.Length >= 30, "no rows")
        Assert.Equal(0, rows.Length Mod 30)
        For r As Integer = 0 To rows.Length \ 30 - 1
            For ch As Integer = 0 To 3
                Dim i As Integer = r * 30 + ch * 4
                Dim v As Integer = (CInt(rows(i)) << 24) Or (CInt(rows(i + 1)) << 16) Or (CInt(rows(i + 2)) << 8) Or rows(i + 3)
                Assert.InRange(v, 0, 5000)  ' TEST values
            Next
            ' Channel 5 is the CTX21 stand-in's current (10.0 A +-20 %, one decimal), with no alarm or error flag.
            Dim c As Integer = r * 30 + 16
            Assert.InRange((CInt(rows(c)) << 24) Or (CInt(rows(c + 1)) << 16) Or (CInt(rows(c + 2)) << 8) Or rows(c + 3), 80, 120)
            Assert.Equal(0, CInt(rows(r * 30 + 29)))
        Next

        ' Clearing leaves nothing to read.
        Assert.Empty(Esm.AskBinary(":MEAS:OUTP:CLR?"))
        Assert.Empty(Esm.AskBinary(":MEAS:OUTP:ACK?"))
    End Sub

    <Fact>
    Public Sub RecorderCommandsReachOnlyTheLoggerDevices()
        ' Only the stand-in is asked (TEST devices have no recorder): count 1, then
        ' address,error,status,count,sd,alarm with status 0 (monitor) or 1 (recording).
        Assert.Equal(":STAT:ALL 1 " & EsmFixture.DeviceIP & ",0,0,0,1,0", Esm.Ask(":STAT:ALL?"))
        Assert.Equal("OK", Esm.Ask(":REC:START"))
        Assert.Matches("^:STAT:ALL 1 127\.0\.0\.50,0,1,[0-9A-F]+,1,0$", Esm.Ask(":STAT:ALL?"))
        Assert.Equal("OK", Esm.Ask(":REC:STOP"))
        Assert.Matches("^:STAT:ALL 1 127\.0\.0\.50,0,0,[0-9A-F]+,1,0$", Esm.Ask(":STAT:ALL?"))
    End Sub

    <Fact>
    Public Sub CommandsItCannotServeGetNoReplyAndTheServerGoesOn()
        Assert.Equal("", Esm.Ask("*IDN? X"))
        Assert.Equal("", Esm.Ask(":INFO:CH? X"))
        Assert.Equal(":INFO:DEV 2", Esm.Ask(":INFO:DEV?"))
        ' Channel and device numbers start at 1.
        Esm.Tell(":CHINFO CH0?")
        Esm.Tell(":DEVINFO DEV0?")
        ' A command cut off by its client's close does not stick to the next client's command.
        Using c As New Net.Sockets.TcpClient("127.0.0.1", Esm.Port)
            c.GetStream().Write(Text.Encoding.ASCII.GetBytes(":INFO"), 0, 5)
        End Using
        Threading.Thread.Sleep(200)
        Assert.Equal(":INFO:DEV 2", Esm.Ask(":INFO:DEV?"))
    End Sub
End Class
