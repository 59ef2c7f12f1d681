''' <summary>
''' Client settings (Option > ClientSetting): lists the configured devices (p_Device_Tmp) and adds,
''' edits and deletes them through frmSetClient, which connects each one it accepts. On closing it
''' makes the connected devices the measured ones and saves ComSettings.ini.
''' </summary>
Public Class frmDispClient
    Inherits System.Windows.Forms.Form

    Private WithEvents lstDevice As New ListBox
    Private WithEvents btnAdd As New Button
    Private WithEvents btnEdit As New Button
    Private WithEvents btnDel As New Button
    Private WithEvents btnClose As New Button

    '設定中のデバイスと、接続できたもののネットワーク（未接続は Nothing）
    Private m_Devices As New List(Of clsDevice)
    ''' <summary>
    ''' Every add, edit and delete below changes both lists at the same index, so m_Networks(i) is
    ''' always the network of m_Devices(i).
    ''' </summary>
    Private m_Networks As New List(Of clsNetwork)
    ''' <summary>
    ''' Only when this is True does closing the form apply the list and save the settings.
    ''' </summary>
    Private m_Changed As Boolean = False

    Public Sub New()
        Dim i As Integer
        Dim Idx As Integer

        Me.Text = My.Resources.IDS_FRM_DISPCLIENT_TITLE
        Me.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(385, 220)
        lstDevice.SetBounds(12, 12, 270, 196)
        btnAdd.SetBounds(293, 12, 80, 30)
        btnAdd.Text = My.Resources.IDS_FRM_DISPCLIENT_BTN_ADD
        btnEdit.SetBounds(293, 48, 80, 30)
        btnEdit.Text = My.Resources.IDS_FRM_DISPCLIENT_BTN_EDIT
        btnDel.SetBounds(293, 84, 80, 30)
        btnDel.Text = My.Resources.IDS_FRM_DISPCLIENT_BTN_DEL
        btnClose.SetBounds(293, 178, 80, 30)
        btnClose.Text = My.Resources.IDS_FRM_DISPCLIENT_BTN_CLOSE
        Me.Controls.AddRange(New Control() {lstDevice, btnAdd, btnEdit, btnDel, btnClose})
        ' Esc clicks btnClose, so a cancelled dialog closes through the same FormClosed path as
        ' the Close button.
        Me.CancelButton = btnClose

        If p_Device_Tmp IsNot Nothing Then
            For i = 0 To p_Device_Tmp.Length - 1
                m_Devices.Add(p_Device_Tmp(i))
                Idx = -1
                ' A configured device counts as connected when Array.IndexOf finds it in p_Device.
                ' Because p_Device and p_Network share one order, its network sits at the same
                ' index. When it is not found, Idx stays -1 and the entry is stored as not
                ' connected.
                If p_Device IsNot Nothing Then Idx = Array.IndexOf(p_Device, p_Device_Tmp(i))
                m_Networks.Add(If(Idx >= 0, p_Network(Idx), Nothing))
            Next
        End If
        subUpdateList()
    End Sub

    ''' <summary>
    ''' The list is rebuilt from m_Devices in order, so list index i is m_Devices index i, which the
    ''' edit and delete handlers rely on.
    ''' </summary>
    Private Sub subUpdateList()
        Dim i As Integer
        Dim Text As String

        lstDevice.Items.Clear()
        For i = 0 To m_Devices.Count - 1
            With m_Devices(i)
                Select Case .Protocol
                    Case clsDevice.EN_PROTOCOL.TCPIP
                        Text = .IPAddress & ":" & .IPPort
                    Case clsDevice.EN_PROTOCOL.USB
                        Text = My.Resources.IDS_STRING_USB & "(" & .USBPort & ")"
                    Case clsDevice.EN_PROTOCOL.COM
                        Text = My.Resources.IDS_STRING_COM & "(" & .COMNum & ")"
                    Case Else
                        Text = My.Resources.IDS_STRING_TEST & "(" & .CHNum & "CH)"
                End Select
                ' The not-connected text takes precedence. A device name is shown only for a
                ' connected device whose name is not empty.
                If m_Networks(i) Is Nothing Then
                    Text = Text & " " & My.Resources.IDS_FRM_DISPCLIENT_UNCONNECT
                ElseIf .Name <> "" Then
                    Text = Text & " " & .Name
                End If
            End With
            lstDevice.Items.Add(Text)
        Next
        ' With an empty list, Edit and Delete are disabled, and no entry is selected.
        btnEdit.Enabled = m_Devices.Count > 0
        btnDel.Enabled = m_Devices.Count > 0
        ' After each rebuild the last entry is selected. After an add this is the new device, and
        ' after a delete it is the last one, not the neighbour of the removed entry.
        If m_Devices.Count > 0 Then lstDevice.SelectedIndex = m_Devices.Count - 1
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' A blank device is passed in. It is kept only if the dialog returns OK, and then together
        ' with the network the dialog connected.
        Dim SetClientFrm As New frmSetClient(New clsDevice)

        If SetClientFrm.ShowDialog(Me) = DialogResult.OK Then
            m_Devices.Add(SetClientFrm.Device)
            m_Networks.Add(SetClientFrm.NetWork)
            m_Changed = True
            subUpdateList()
        End If
        ' A form shown with ShowDialog is only hidden when it closes, so it is disposed here
        ' explicitly.
        SetClientFrm.Dispose()
    End Sub

    ''' <summary>
    ''' Double-clicking an entry in the list also opens it for editing.
    ''' </summary>
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click, lstDevice.DoubleClick
        Dim Idx As Integer = lstDevice.SelectedIndex
        If Idx < 0 Then Exit Sub

        ' The dialog edits a copy, so Cancel leaves the entry as it was.
        Dim SetClientFrm As New frmSetClient(m_Devices(Idx).DeepCopy)
        If SetClientFrm.ShowDialog(Me) = DialogResult.OK Then
            ' On OK the edited copy and its network replace the old pair at the same index.
            m_Devices(Idx) = SetClientFrm.Device
            m_Networks(Idx) = SetClientFrm.NetWork
            m_Changed = True
            subUpdateList()
        End If
        SetClientFrm.Dispose()
    End Sub

    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        Dim Idx As Integer = lstDevice.SelectedIndex
        If Idx < 0 Then Exit Sub

        ' Both lists lose the entry at the same index, which keeps them paired.
        m_Devices.RemoveAt(Idx)
        m_Networks.RemoveAt(Idx)
        m_Changed = True
        subUpdateList()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the list: the configured devices become p_Device_Tmp (saved to ComSettings.ini), the
    ''' connected ones the measured devices.
    ''' </summary>
    Private Sub frmDispClient_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim Devices As New List(Of clsDevice)
        Dim Networks As New List(Of clsNetwork)
        Dim i As Integer

        ' When nothing was changed, closing the form leaves p_Device_Tmp, the connected devices
        ' and the settings file as they were.
        If Not m_Changed Then Exit Sub

        For i = 0 To m_Devices.Count - 1
            ' IDs are renumbered from 0 in list order. After the second of three devices is
            ' deleted, the former third device gets ID 1.
            m_Devices(i).ID = i
            If m_Networks(i) IsNot Nothing Then
                Devices.Add(m_Devices(i))
                Networks.Add(m_Networks(i))
            End If
        Next
        ' Every configured device, connected or not, goes into p_Device_Tmp. Only the connected
        ' pairs went into Devices and Networks.
        p_Device_Tmp = m_Devices.ToArray()
        p_ComSettingCnt = p_Device_Tmp.Length

        ' This uses the same routine as start-up, so network numbers, names and measured channels
        ' are built the same way.
        frmCnctStatus.SetConnectedDevices(Devices, Networks)

        fncSetComSettingData()
        ' The copy step runs only after fncSetComSettingData has run.
        subCopyMyComSettingsFile()
    End Sub

End Class
