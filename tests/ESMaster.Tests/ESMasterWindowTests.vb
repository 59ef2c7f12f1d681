Imports Xunit

''' <summary>
''' The jobs of ES Master's window and menus, worked through its own forms. ES Master runs in an
''' application domain of the test process (EsmDomain), as the window is only reached from the
''' tray, which Xvfb does not have.
''' </summary>
<Collection("ES Master window")>
Public Class ESMasterWindowTests

    Private Shared Function TestDevices(ParamArray chNums As Integer()) As String
        Dim s As New Text.StringBuilder
        For i As Integer = 0 To chNums.Length - 1
            ' Each entry becomes one section, numbered "[000]", "[001]" and so on. All entries
            ' share the loopback address and port 2323, and only CHNum varies. {1} is CRLF and
            ' ends every key line, so TestDevices(4, 2) gives two sections with CHNum=4 and
            ' CHNum=2.
            s.AppendFormat("[{0:000}]{1}Format=255{1}Protocol=255{1}IPAddress=127.0.0.1{1}IPPort=2323{1}USBPort=1{1}CHNum={2}{1}COM=1{1}", i, vbCrLf, chNums(i))
        Next
        Return s.ToString()
    End Function

    <Fact>
    Public Sub ClientSettingAddsADeviceThatIsMeasuredAndKeptAfterARestart()
        Using host As New EsmHost(TestDevices(4))
            Using esm As New EsmDomain(host)
                esm.Agent.Click("frmMain", "mnuDispClient")
                esm.Agent.WaitForm("frmDispClient")
                esm.Agent.Click("frmDispClient", "btnAdd")
                esm.Agent.WaitForm("frmSetClient")
                esm.Agent.SetChecked("frmSetClient", "chkTest", True)
                esm.Agent.SetText("frmSetClient", "txtTestCH", "2")
                esm.Agent.Click("frmSetClient", "btnOK")
                esm.Agent.WaitClosed("frmSetClient")
                esm.Agent.Click("frmDispClient", "btnClose")
                esm.Agent.WaitClosed("frmDispClient")

                ' The four channels from ComSettings plus the two test channels of the new client
                ' give the total of 6 below.
                Assert.Equal(":INFO:DEV 2", host.Ask(":INFO:DEV?"))
                Assert.Equal(":DEVINFO DEV2 2 TEST_2 FF FF 127.0.0.1 913 1 2 1 TEST_2", host.Ask(":DEVINFO DEV2?"))
                Assert.Equal(":INFO:CH 6", host.Ask(":INFO:CH?"))
                host.Tell(":MEAS:START")
                ' Measurement runs for 2.5 s so that some rows exist to be read before the stop.
                Threading.Thread.Sleep(2500)
                Dim rows As Byte() = host.AskBinary(":MEAS:OUTP:ACK?")
                host.Tell(":MEAS:STOP")
                ' The data comes in 36-byte rows, so it must hold at least one row and a whole
                ' number of rows.
                Assert.True(rows.Length >= 36, "no rows")
                Assert.Equal(0, rows.Length Mod 36)
            End Using

            ' The first domain's Dispose exits ES Master through mnuExit, but the host folder
            ' stays. The new instance must find the added client there.
            Using esm As New EsmDomain(host)
                Assert.Equal(":INFO:DEV 2", host.Ask(":INFO:DEV?"))
                Assert.Equal(":INFO:CH 6", host.Ask(":INFO:CH?"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LanSettingMovesTheServerToTheNewPortAndKeepsIt()
        Using host As New EsmHost(TestDevices(4))
            ' The port is free as of this call. Nothing holds it until ES Master is told to use
            ' it.
            Dim newPort As Integer = EsmHost.FreePort("127.0.0.1")
            Using esm As New EsmDomain(host)
                ' The handler is called directly with a Nothing sender. CallMethod does not wait,
                ' because the handler opens a modal dialog.
                esm.Agent.CallMethod("frmMain", "mnuSetServer_Click", Nothing, EventArgs.Empty)
                esm.Agent.WaitForm("frmSetServer")
                ' The dialog shows the port ES Master is serving, which SetPort set to host.Port.
                Assert.Equal(host.Port.ToString(), esm.Agent.GetText("frmSetServer", "txtIPPort"))
                esm.Agent.SetText("frmSetServer", "txtIPPort", newPort.ToString())
                esm.Agent.Click("frmSetServer", "btnOK")
                esm.Agent.WaitClosed("frmSetServer")
                ' This gives the server time to leave the old port and listen on the new one.
                Threading.Thread.Sleep(500)

                ' The old port no longer accepts connections.
                Assert.Throws(Of Net.Sockets.SocketException)(Function() host.Ask("*IDN?"))
                ' From here on, Ask and Tell connect to newPort instead of Port.
                host.CommandPort = newPort
                Assert.Equal(":INFO:DEV 1", host.Ask(":INFO:DEV?"))
            End Using

            ' The port is saved at exit and served at the next start.
            Using esm As New EsmDomain(host, givePort:=False)
                ' With givePort False, m_PortNo is not set, so the only way the server can be on
                ' newPort is the saved setting.
                Assert.Equal(":INFO:DEV 1", host.Ask(":INFO:DEV?"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TreeGroupsByNetworkOrByDeviceAndRenamesSensors()
        Using host As New EsmHost(TestDevices(4, 2))
            IO.File.WriteAllText(IO.Path.Combine(host.Folder, "LANG_EN"), "")
            Using esm As New EsmDomain(host)
                ' Grouped by network, each sensor sits under its own "TEST" node. Grouped by
                ' device, both sensors share one "TEST" node.
                Assert.Equal("TEST" & vbLf & "  TEST_1" & vbLf & "TEST" & vbLf & "  TEST_2", esm.Agent.TreeText("frmMain", "TreeView1"))
                esm.Agent.SetChecked("frmMain", "rdSortDevice", True)
                Assert.Equal("TEST" & vbLf & "  TEST_1" & vbLf & "  TEST_2", esm.Agent.TreeText("frmMain", "TreeView1"))

                ' A new name (at most 7 characters) names the sensor's channels.
                esm.Agent.EditTreeLabel("frmMain", "TreeView1", "Room1", 0, 0)
                ' Path (0, 0) is TEST_1, whose first channel is CH1, and the new name is given a
                ' "-1" suffix for it.
                Assert.Equal(":CHINFO CH1 FF 0 0 ""Room1-1"" 0", host.Ask(":CHINFO CH1?"))
                esm.Agent.EditTreeLabel("frmMain", "TreeView1", "Sensor12", 0, 1)
                ' "Sensor12" has 8 characters, over the limit of 7, so the first channel of TEST_2
                ' keeps "TEST_2-1". That channel is CH5, because TEST_1 holds CH1 to CH4.
                Assert.Equal(":CHINFO CH5 FF 0 0 ""TEST_2-1"" 0", host.Ask(":CHINFO CH5?"))
                ' The top level (device kinds) cannot be renamed.
                esm.Agent.EditTreeLabel("frmMain", "TreeView1", "X", 0)
                ' A path of only 0 is the top node, and the tree text is unchanged after the edit.
                Assert.Equal("TEST" & vbLf & "  TEST_1" & vbLf & "  TEST_2", esm.Agent.TreeText("frmMain", "TreeView1"))

                ' Exit from the tray menu.
                esm.Agent.Click("frmMain", "cmMnuExit")
                Assert.True(esm.WaitExit(10000))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub VersionBoxShowsTheVersionAndExitEndsTheProgram()
        Using host As New EsmHost(TestDevices(4))
            Using esm As New EsmDomain(host)
                esm.Agent.Click("frmMain", "mnuVer")
                esm.Agent.WaitForm("frmAbout")
                Assert.Matches("[0-9]+\.[0-9]+\.[0-9]+\.[0-9]+$", esm.Agent.GetText("frmAbout", "lblVersion"))
                esm.Agent.Click("frmAbout", "btnOK")
                esm.Agent.WaitClosed("frmAbout")

                ' The server still answers after the dialog has been closed.
                Assert.Equal(":INFO:DEV 1", host.Ask(":INFO:DEV?"))
                esm.Agent.Click("frmMain", "mnuExit")
                Assert.True(esm.WaitExit(10000))
                ' Once Main has returned, the command port refuses connections.
                Assert.Throws(Of Net.Sockets.SocketException)(Function() host.Ask("*IDN?"))
            End Using
        End Using
    End Sub
End Class
