''' <summary>
''' Connection status dialog shown at start: connects each device ComSettings.ini lists
''' (p_Device_Tmp) with SetNetworkInfo, then makes the connected ones the measured devices.
''' </summary>
Public Class frmCnctStatus
    Inherits System.Windows.Forms.Form

    Private lblStatus As New Label
    Private pgbStatus As New ProgressBar
    ''' <summary>
    ''' The flag starts True and is cleared only at the end of the Shown handler, just before the
    ''' dialog closes itself. A caller that polls IsCnctBusy therefore sees False only once every
    ''' device has been tried.
    ''' </summary>
    Private m_CnctBusy As Boolean = True

    ''' <summary>True while the devices are still being connected.</summary>
    Public ReadOnly Property IsCnctBusy() As Boolean
        Get
            Return m_CnctBusy
        End Get
    End Property

    Public Sub New()
        Me.Text = My.Resources.IDS_FRM_CNCTSTATUS_TITLE
        Me.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' With no control box the user cannot close the dialog while it connects. It closes itself
        ' once the loop is done.
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(320, 72)
        lblStatus.SetBounds(12, 10, 296, 22)
        pgbStatus.SetBounds(12, 38, 296, 20)
        Me.Controls.Add(lblStatus)
        Me.Controls.Add(pgbStatus)
    End Sub

    ''' <summary>
    ''' The work runs in Shown rather than Load, so the window is already on screen. It runs
    ''' synchronously on the UI thread and blocks there until every listed device has been tried.
    ''' </summary>
    Private Sub frmCnctStatus_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim Devices As New List(Of clsDevice)
        Dim Networks As New List(Of clsNetwork)
        Dim NetWork As clsNetwork
        Dim i As Integer

        For i = 0 To p_Device_Tmp.Length - 1
            With p_Device_Tmp(i)
                Select Case .Protocol
                    Case clsDevice.EN_PROTOCOL.TCPIP
                        lblStatus.Text = My.Resources.IDS_FRM_CNCTSTATUS_CONNECTING & .IPAddress
                    Case clsDevice.EN_PROTOCOL.COM
                        lblStatus.Text = My.Resources.IDS_FRM_CNCTSTATUS_CONNECTING & My.Resources.IDS_STRING_COM & "(" & .COMNum & ")"
                        ' For a serial device, p_ActiveCompoway is set from the device name before
                        ' SetNetworkInfo is called for that device.
                        p_ActiveCompoway = fncGetActiveCompoway(.Name)
                    Case clsDevice.EN_PROTOCOL.USB
                        lblStatus.Text = My.Resources.IDS_FRM_CNCTSTATUS_CONNECTING & My.Resources.IDS_STRING_USB & "(" & .USBPort & ")"
                    Case Else
                        lblStatus.Text = My.Resources.IDS_FRM_CNCTSTATUS_CONNECTING & My.Resources.IDS_STRING_TEST
                End Select
            End With
            ' The bar shows the share of devices already tried, using integer division. With 3
            ' devices it reads 0, 33 and 66, and it is set to 100 after the loop.
            pgbStatus.Value = i * 100 \ p_Device_Tmp.Length
            ' The loop keeps the UI thread busy, so DoEvents is what lets the label and progress
            ' bar repaint for each device.
            Application.DoEvents()

            NetWork = New clsNetwork
            ' The state is set to CONNECT before the attempt and put back to UNCONNECT on failure,
            ' so each device ends the loop in one of those two states.
            p_Device_Tmp(i).State = clsDevice.EN_STATE.CONNECT
            ' The device and its network are added together, so Devices(i) and Networks(i) stay a
            ' pair, which SetConnectedDevices relies on.
            If SetNetworkInfo(p_Device_Tmp(i), NetWork) Then
                Devices.Add(p_Device_Tmp(i))
                Networks.Add(NetWork)
            Else
                p_Device_Tmp(i).State = clsDevice.EN_STATE.UNCONNECT
            End If
        Next
        pgbStatus.Value = 100

        SetConnectedDevices(Devices, Networks)

        m_CnctBusy = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Makes the given devices (with their networks, same order) the connected devices: numbers the
    ''' networks, names the devices and sensors, builds the measured channels and writes the
    ''' connecting-info file.
    ''' </summary>
    Public Shared Sub SetConnectedDevices(ByVal Devices As List(Of clsDevice), ByVal Networks As List(Of clsNetwork))
        Dim i As Integer

        p_DeviceCnt = Devices.Count
        ' With no devices, the shared arrays and the measure are cleared and the channel count
        ' becomes 0. The naming routine still runs, with Nothing arrays, but no measure is built
        ' and no connecting-info file is written.
        If p_DeviceCnt = 0 Then
            p_Device = Nothing
            p_Network = Nothing
            p_Measure.Device = Nothing
            p_Measure.Network = Nothing
            p_Measure.CHNum = 0
            subSetDeviceName(p_Network, p_Device)
            Exit Sub
        End If

        p_Device = Devices.ToArray()
        p_Network = Networks.ToArray()
        For i = 0 To p_DeviceCnt - 1
            ' Network numbers are 1-based in list order and are written to both members of each
            ' pair. With two devices, the first pair gets 1 and the second gets 2.
            p_Network(i).NWNo = i + 1
            p_Device(i).NWNo = i + 1
        Next

        subSetDeviceName(p_Network, p_Device)
        For i = 0 To p_DeviceCnt - 1
            ' This has to follow subSetDeviceName, because each device takes its name from its
            ' network's parent node.
            p_Device(i).Name = p_Network(i).ParentNodeInfo.Name
        Next
        CreateMeasure()
        fncSetConnectingInfo()
    End Sub

End Class
