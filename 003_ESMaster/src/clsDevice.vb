' Manages one measurement device: it holds the device's addressing settings, opens a TCP or serial
' transport on demand, sends command strings and checks the replies through a formatter object
' chosen by ComFormat. The query methods share one path. The formatter builds a command string,
' Cmnd opens the port, sends with retries and closes it, and on success the formatter decodes the
' reply into a byte array that it then parses into the caller's outputs. Failed opens and sends
' are appended to a log file beside the executable. They can also raise message boxes, gated by
' ErrMsgFlg and a counter of failed connection time. A second group of methods sends packet
' commands through a client created per call, with its own retry loop. ComFormat must be set
' before PortOpen or Cmnd, since both read the formatter.
Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.IO

Public Class clsDevice
    Implements ICloneable

    ''' <summary>
    ''' Built on MemberwiseClone, so value fields are copied but the formatter, any open transport
    ''' and the background worker are shared by reference with the original; assigning a new
    ''' transport in the copy changes only the copy's field, while both instances keep using the
    ''' same worker.
    ''' </summary>
    Public Function DeepCopy() As clsDevice
        Dim add As clsDevice = CType(Me.Clone, clsDevice)

        DeepCopy = add

    End Function

    ''' <summary>
    ''' Private, so callers get the typed result through DeepCopy.
    ''' </summary>
    Private Function Clone() As Object Implements System.ICloneable.Clone
        Clone = MemberwiseClone()
    End Function

    ''' <summary>
    ''' Selects which formatter the ComFormat setter builds; any other value falls back to the ES
    ''' formatter.
    ''' </summary>
    Public Enum EN_COM_FORMAT
        ES = 0
        CMPWF = 1
        TEST = 255
    End Enum

    Public Enum EN_ERR_MSG
        MSG_OFF = 0
        MSG_ON = 1
    End Enum

    ''' <summary>
    ''' fncGetMeasVal casts the formatter's numeric result to this enum, so the formatter's results
    ''' must line up with these values; ERR_HARD is only ever set here, after a reply with nonzero
    ''' response codes.
    ''' </summary>
    Public Enum EN_MEAS_RSLT
        OK = 0
        NON_MEAS = 1
        ERR_MEAS = 2
        ERR_HARD = 3
    End Enum

    Private Const C_DEF_NWNO As Integer = 0
    Private Const C_DEF_NAME As String = ""

    Private Const C_DEF_IP_ADDRESS As String = "192.168.0.10"
    Private Const C_DEF_USP_PORT As Integer = 1
    Private Const C_DEF_IP_PORT As Integer = 2323

    Private Const C_DEF_CHNUM As Integer = 1

    Private Const C_DEF_RETRY As Integer = 3
    ''' <summary>
    ''' Timeouts are in milliseconds; PortOpen divides the connect timeout by 1000 to add whole
    ''' seconds to the failed-connection counter.
    ''' </summary>
    Private Const C_DEF_RECVING_TIMEOUT As Long = 3000
    Private Const C_DEF_CONNECT_TIMEOUT As Long = 3000

    Private Const C_ERRFILE_NAME As String = "ComErr.log"
    ''' <summary>
    ''' Seconds of consecutive failed connect time needed before PortOpen requests a message box.
    ''' </summary>
    Private Const C_CNCT_ERROR_TIME As Integer = 30

    Private Const C_DEF_COMNUM As Integer = 1

    Private Const C_DEF_SERIAL_NUM As String = ""

    Private Const C_DEF_ID As Integer = 0

    ''' <summary>
    ''' Only the transport that matches Protocol is used; PortOpen creates it fresh on each call and
    ''' PortClose releases it.
    ''' </summary>
    Private clsTCPIP As clsTCPClient
    Private clsCOM As clsCOM
    ''' <summary>
    ''' Declared without a type, so calls on the formatter are resolved at run time; it holds
    ''' whatever object the ComFormat setter last built.
    ''' </summary>
    Private CmndFormat

    Private m_NWNo As Integer
    Public Property NWNo() As Integer
        Get
            Return m_NWNo
        End Get
        Set(ByVal Value As Integer)
            m_NWNo = Value
        End Set
    End Property

    Private m_Name As String
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property


    Private m_ComFormat As EN_COM_FORMAT
    Public Property ComFormat() As EN_COM_FORMAT
        Get
            Return m_ComFormat
        End Get
        Set(ByVal Value As EN_COM_FORMAT)
            ' Every assignment builds a new formatter, even for an unchanged value, so state given
            ' to the old one (such as CHNum in test mode) is lost.
            m_ComFormat = Value
            If Not CmndFormat Is Nothing Then
                CmndFormat = Nothing
            End If
            Select Case m_ComFormat
                Case EN_COM_FORMAT.ES
                    CmndFormat = New clsESCom(clsESCom.EN_CHKSUM.CHKSUM_ON)
                Case EN_COM_FORMAT.CMPWF
                    CmndFormat = New clsCompoway(clsCompoway.EN_CHKSUM.CHKSUM_ON)
                Case EN_COM_FORMAT.TEST
                    CmndFormat = New clsTest(clsTest.EN_CHKSUM.CHKSUM_OFF)
                Case Else
                    CmndFormat = New clsESCom(clsESCom.EN_CHKSUM.CHKSUM_ON)
            End Select
        End Set
    End Property

    Public Enum EN_PROTOCOL
        TCPIP = 0
        USB = 1
        COM = 2
        TEST = 255
    End Enum
    Private m_Protocol As EN_PROTOCOL
    Public Property Protocol() As EN_PROTOCOL
        Get
            Return m_Protocol
        End Get
        Set(ByVal Value As EN_PROTOCOL)
            m_Protocol = Value
        End Set
    End Property

    Private m_IPAddress As String
    Public Property IPAddress() As String
        Get
            Return m_IPAddress
        End Get
        Set(ByVal Value As String)
            m_IPAddress = Value
        End Set
    End Property

    Private m_IPPort As Integer
    Public Property IPPort() As Integer
        Get
            Return m_IPPort
        End Get
        Set(ByVal Value As Integer)
            m_IPPort = Value
        End Set
    End Property

    Private m_USBPort As Integer
    Public Property USBPort() As Integer
        Get
            Return m_USBPort
        End Get
        Set(ByVal Value As Integer)
            m_USBPort = Value
        End Set
    End Property

    Private m_CHNum As Integer
    Public Property CHNum() As Integer
        Get
            Return m_CHNum
        End Get
        Set(ByVal Value As Integer)
            m_CHNum = Value
        End Set
    End Property

    Private m_COMNum As String
    Public Property COMNum() As String
        Get
            Return m_COMNum
        End Get
        Set(ByVal Value As String)
            m_COMNum = Value
        End Set
    End Property

    Private m_SerialNum As String
    Public Property SerialNum() As String
        Get
            Return m_SerialNum
        End Get
        Set(ByVal Value As String)
            m_SerialNum = Value
        End Set
    End Property

    Private m_ID As Integer
    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property

    Public Enum EN_STATE
        UNCONNECT = 0
        CONNECT = 1
    End Enum
    Private m_State As EN_STATE
    Public Property State() As EN_STATE
        Get
            Return m_State
        End Get
        Set(ByVal Value As EN_STATE)
            m_State = Value
        End Set
    End Property

    Private m_CnctError As Integer
    ''' <summary>
    ''' m_CnctError counts seconds of failed connects in PortOpen. Setting ErrMsgFlg resets that
    ''' count, and the flag works as a one-shot: the worker clears it before showing a box, so at
    ''' most one box appears until it is set again.
    ''' </summary>
    Private m_ErrMsgFlg As Boolean = False
    Public Property ErrMsgFlg() As Boolean
        Get
            Return m_ErrMsgFlg
        End Get
        Set(ByVal Value As Boolean)
            m_CnctError = 0
            m_ErrMsgFlg = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by Cmnd when a reply is decoded but carries nonzero response codes; fncGetMeasVal clears
    ''' it before each exchange.
    ''' </summary>
    Private m_HardErr As Boolean
    Public Property HardErr() As Boolean
        Get
            Return m_HardErr
        End Get
        Set(ByVal Value As Boolean)
            m_HardErr = Value
        End Set
    End Property

    ''' <summary>
    ''' One worker per instance, so only one connection-error box can be in progress at a time.
    ''' </summary>
    Private bwErrMsg As BackgroundWorker = New BackgroundWorker

    Public Sub New()

        Me.NWNo = C_DEF_NWNO
        Me.Name = C_DEF_NAME

        Me.ComFormat = EN_COM_FORMAT.ES
        Me.Protocol = EN_PROTOCOL.TCPIP

        ' The default address comes from a shared module setting rather than C_DEF_IP_ADDRESS.
        Me.IPAddress = mduDefine.p_IPAddress
        Me.IPPort = C_DEF_IP_PORT
        Me.USBPort = C_DEF_USP_PORT

        Me.CHNum = C_DEF_CHNUM
        Me.ErrMsgFlg = False
        Me.COMNum = C_DEF_COMNUM
        Me.SerialNum = C_DEF_SERIAL_NUM

        Me.ID = C_DEF_ID

        Me.State = EN_STATE.UNCONNECT

    End Sub

    ''' <summary>
    ''' Leaves NWNo, Name, SerialNum, ID, ErrMsgFlg and State at type defaults (State is 0, which is
    ''' UNCONNECT); ComNum is converted implicitly to the string property, so 3 becomes "3".
    ''' </summary>
    Public Sub New(ByVal comFormat As clsDevice.EN_COM_FORMAT, ByVal protocol As clsDevice.EN_PROTOCOL, ByVal ipAddress As String, ByVal ipPort As Integer, ByVal usbPort As Integer, ByVal chNum As Integer, ByVal ComNum As Integer)

        Me.ComFormat = comFormat
        Me.Protocol = protocol
        Me.IPAddress = ipAddress
        Me.IPPort = ipPort
        Me.USBPort = usbPort
        Me.CHNum = chNum
        Me.COMNum = ComNum

    End Sub

    ''' <summary>
    ''' Creates a new transport on every call, gives it the formatter's start and end characters so
    ''' framing matches the protocol, and returns True when it opens. USB opens nothing, so it is
    ''' always reported, and logged, as a failure. TEST only prepares a client, passes CHNum to the
    ''' formatter and reports success.
    ''' </summary>
    Public Function PortOpen(Optional ByVal CnctTimeOut As Long = C_DEF_CONNECT_TIMEOUT) As Boolean

        Dim Ret As Boolean
        Dim ErrFile As String
        Dim ErrMsg As String = ""

        Ret = False

        Select Case Me.m_Protocol

            Case EN_PROTOCOL.TCPIP
                ' The address and port passed to the constructor are replaced by this device's
                ' settings just below, before the port opens.
                clsTCPIP = New clsTCPClient(C_DEF_IP_ADDRESS, C_DEF_IP_PORT, Nothing, vbCrLf)
                With clsTCPIP
                    .IPAdrs = Me.m_IPAddress
                    .IPPort = Me.m_IPPort
                End With
                clsTCPIP.StartChar = CStr(CmndFormat.StartChar)
                clsTCPIP.EndChar = CStr(CmndFormat.EndChar)

                Ret = clsTCPIP.PortOpen(CnctTimeOut)

            Case EN_PROTOCOL.USB

            Case EN_PROTOCOL.COM
                ' The property block below overrides these constructor settings, so the port name,
                ' even parity and other values set there are the ones used when opening.
                clsCOM = New clsCOM("COM1", clsCOM.EN_BAUDRATE.EN_BAUDRATE_9600, clsCOM.EN_DATABIT.EN_DATABIT_7, clsCOM.EN_PARITY.EN_PARITY_ODD, clsCOM.EN_STOPBIT.EN_STOPBIT_TWO, clsCOM.EN_STOPBIT.EN_STOPBIT_NONE, 0, 3000, Chr(2), Chr(3))
                With clsCOM
                    .prpCOM = Me.m_COMNum
                    .prpBaudrate = clsCOM.EN_BAUDRATE.EN_BAUDRATE_9600
                    .prpDataBit = clsCOM.EN_DATABIT.EN_DATABIT_7
                    .prpParity = clsCOM.EN_PARITY.EN_PARITY_EVEN
                    .prpStopBit = clsCOM.EN_STOPBIT.EN_STOPBIT_TWO
                    .prpFlow = clsCOM.EN_FLOW.EN_FLOW_NONE
                    .prpStartChar = CmndFormat.StartChar
                    .prpEndChar = CmndFormat.EndChar
                End With

                Ret = clsCOM.fncPortOpen(CnctTimeOut)

            Case EN_PROTOCOL.TEST
                clsTCPIP = New clsTCPClient(C_DEF_IP_ADDRESS, C_DEF_IP_PORT, Nothing, vbCrLf)
                With clsTCPIP
                    .IPAdrs = Me.m_IPAddress
                    .IPPort = Me.m_IPPort
                End With
                clsTCPIP.StartChar = CStr(CmndFormat.StartChar)
                clsTCPIP.EndChar = CStr(CmndFormat.EndChar)
                CmndFormat.CHNum = Me.CHNum
                Ret = True
        End Select

        ' Failure path: logs which transport failed, then decides whether enough failed time has
        ' passed to show a box.
        If Ret = False Then
            ErrFile = My.Application.Info.DirectoryPath & "\" & C_ERRFILE_NAME

            Select Case Me.m_Protocol

                Case EN_PROTOCOL.TCPIP
                    ErrMsg = "TCPIP" & "(" & Me.m_IPAddress & ":" & Me.m_IPPort & ")" & Chr(13) + Chr(10)

                Case EN_PROTOCOL.USB
                    ErrMsg = "USB"

                Case EN_PROTOCOL.COM
                    ErrMsg = "COM"

                Case EN_PROTOCOL.TEST
                    ErrMsg = "Test" + Chr(13) + Chr(10)

            End Select

            ErrMsg = ErrMsg & My.Resources.IDS_MSG_COM_ERR & Chr(13) + Chr(10) & My.Resources.IDS_MSG_COM_ERR_OPEN & Chr(13) + Chr(10)
            fncWriteFile(ErrFile, ErrMsg)

            ' With the default 3000 ms timeout each failure adds 3, so the tenth consecutive
            ' failure reaches 30, resets the counter and requests a box; the box appears only if
            ' ErrMsgFlg is set.
            If m_CnctError < C_CNCT_ERROR_TIME Then
                m_CnctError = m_CnctError + (CnctTimeOut \ 1000)
            End If
            If m_CnctError >= C_CNCT_ERROR_TIME Then
                m_CnctError = 0
                DispMsgBox(ErrMsg & Now.ToString)
            End If
        Else
            ' Any successful open clears the counter, so only consecutive failures count.
            m_CnctError = 0
        End If

        Return Ret

    End Function

    ''' <summary>
    ''' Removing the handlers before adding them keeps exactly one subscription each, however often
    ''' this runs. A message arriving while an earlier box is still open is dropped.
    ''' </summary>
    Private Sub DispMsgBox(Msg As String)

        RemoveHandler bwErrMsg.DoWork, AddressOf bwErrMsg_DoWork
        RemoveHandler bwErrMsg.RunWorkerCompleted, AddressOf bwErrMsg_RunWorkerCompleted
        AddHandler bwErrMsg.DoWork, AddressOf bwErrMsg_DoWork
        AddHandler bwErrMsg.RunWorkerCompleted, AddressOf bwErrMsg_RunWorkerCompleted

        If Not bwErrMsg.IsBusy Then
            bwErrMsg.RunWorkerAsync(Msg)
        End If

    End Sub


    ''' <summary>
    ''' Runs on a worker thread. The flag is cleared before the box is shown, so further failures
    ''' stay silent until a caller sets ErrMsgFlg again.
    ''' </summary>
    Private Sub bwErrMsg_DoWork(sender As Object, e As DoWorkEventArgs)

        If m_ErrMsgFlg Then
            m_ErrMsgFlg = False
            MessageBox.Show(e.Argument, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Exceptions thrown in DoWork arrive here; they are shown and appended, with a timestamp, to a
    ''' log file under the user's roaming application-data folder.
    ''' </summary>
    Private Sub bwErrMsg_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)

        If (e.Error IsNot Nothing) Then

            MessageBox.Show(e.Error.ToString())

            Dim appFolderPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\OMRON\ESM"
            Using sw As New StreamWriter(Path.Combine(appFolderPath, "omronlog.txt"), True)
                sw.WriteLine(DateTime.Now.ToString())
                sw.WriteLine(e.[Error].ToString())
                sw.WriteLine()
            End Using

        ElseIf (e.Cancelled = True) Then

        End If

    End Sub

    ''' <summary>
    ''' Closes the transport for the current Protocol and drops the reference, doing nothing when
    ''' none is held; Protocol must not change between PortOpen and PortClose, or the other
    ''' transport is left open.
    ''' </summary>
    Public Sub PortClose()


        Select Case Me.m_Protocol

            Case EN_PROTOCOL.TCPIP
                If Not clsTCPIP Is Nothing Then
                    clsTCPIP.PortClose()
                    clsTCPIP = Nothing
                End If
            Case EN_PROTOCOL.USB

            Case EN_PROTOCOL.COM
                If Not clsCOM Is Nothing Then
                    clsCOM.fncPortClose()
                    clsCOM = Nothing
                End If

            Case EN_PROTOCOL.TEST
                If Not clsTCPIP Is Nothing Then
                    clsTCPIP.PortClose()
                    clsTCPIP = Nothing
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Sends SendBuff and returns True only when a reply passes the formatter's check with main and
    ''' sub response codes both zero, with Data then filled by the formatter. When blnPortOpen is
    ''' True the port is opened here and closed before returning; when False the caller must already
    ''' have opened it.
    ''' </summary>
    Public Function Cmnd(ByVal SendBuff As String, ByRef ResBuff As String, ByRef Data() As Byte,
                         Optional ByVal TimeOut As Long = C_DEF_RECVING_TIMEOUT,
                         Optional ByVal lRetry As Long = C_DEF_RETRY,
                         Optional ByVal ErrMsg As EN_ERR_MSG = EN_ERR_MSG.MSG_ON,
                         Optional ByVal blnPortOpen As Boolean = True,
                         Optional ByVal CnstTimeout As Long = C_DEF_CONNECT_TIMEOUT) As Boolean

        Dim Ret As Boolean = False

        Dim sndRes As Boolean = False
        Dim MainRsp As Integer
        Dim SubRsp As Integer
        Dim i As Integer
        Dim ErrFile, ErrType, ErrMsgTxt As String
        Dim ErrStr As String = ""

        Dim bRet As Boolean

        ' The outer loop repeats the whole exchange only when the user chooses Retry after a send
        ' failure.
        Do
            bRet = False
            If blnPortOpen = True Then
                If PortOpen(CnstTimeout) = False Then
                    Return (Ret)
                End If
            End If

            ' Runs lRetry + 1 attempts; the default of 3 gives i = 0 to 3, four sends.
            For i = 0 To lRetry

                ' Cleared per attempt, so ResBuff holds only the last attempt's reply.
                ResBuff = ""
                Select Case m_Protocol

                    Case EN_PROTOCOL.TCPIP
                        sndRes = clsTCPIP.Cmnd(SendBuff, ResBuff, TimeOut)

                    Case EN_PROTOCOL.USB

                    Case EN_PROTOCOL.COM
                        sndRes = clsCOM.fncCompoway(SendBuff, ResBuff, TimeOut)

                    Case EN_PROTOCOL.TEST
                        sndRes = True
                End Select

                If sndRes = True Then
                    MainRsp = 0
                    SubRsp = 0
                    ' A reply that fails the check is resent without reopening. If every attempt
                    ' fails the check, sndRes stays True and the code after the loop judges the
                    ' codes from the last check.
                    If CmndFormat.fncChkRes(ResBuff, MainRsp, SubRsp) <> True Then
                        Continue For
                    End If
                    Exit For
                Else

                    ' A failed send reopens the transport before the next attempt; if reopening
                    ' fails, the method returns False at once, relying on PortOpen's own logging.
                    If blnPortOpen = True Then
                        PortClose()
                        If PortOpen(CnstTimeout) = False Then
                            Return (Ret)
                        End If
                    End If

                End If

            Next

            ' The port is closed before any dialog, so it is not held open while waiting on the
            ' user.
            If blnPortOpen = True Then
                PortClose()
            End If

            If sndRes = True Then
                ' Nonzero codes mean the device answered with an error: HardErr is set and False
                ' is returned without logging or a dialog.
                If MainRsp = 0 And SubRsp = 0 Then
                    CmndFormat.DataFromRsv(Data, ResBuff)
                    Ret = True
                Else
                    m_HardErr = True
                End If
            Else
                ' Only a send failure on the last attempt is logged and may be offered to the user
                ' for retry.
                bRet = True
                ErrStr = My.Resources.IDS_MSG_COM_ERR_TIMEOUT
            End If

            If bRet = True Then

                ErrFile = My.Application.Info.DirectoryPath & "\" & C_ERRFILE_NAME

                ErrType = ""
                Select Case Me.m_Protocol

                    Case EN_PROTOCOL.TCPIP
                        ErrType = "TCPIP" & "(" & Me.m_IPAddress & ":" & Me.m_IPPort & ")" & Chr(13) + Chr(10)

                    Case EN_PROTOCOL.USB
                        ErrType = "USB"

                    Case EN_PROTOCOL.COM
                        ErrType = "COM"
                    Case EN_PROTOCOL.TEST
                        ErrType = "Test" + Chr(13) + Chr(10)
                End Select

                ErrMsgTxt = ErrType & My.Resources.IDS_MSG_COM_ERR & Chr(13) + Chr(10) & ErrStr & Chr(13) + Chr(10)
                ' The sent and received text is added to the log entry to help diagnosis.
                ErrMsgTxt = ErrMsgTxt & "Send: " & SendBuff
                ErrMsgTxt = ErrMsgTxt & "Resv: " & ResBuff

                fncWriteFile(ErrFile, ErrMsgTxt)

                ' With MSG_OFF the failure is logged and the method returns False at once; Retry
                ' in the dialog reopens the port and starts a new round of attempts.
                If ErrMsg = EN_ERR_MSG.MSG_ON Then

                    Select Case MessageBox.Show(My.Resources.IDS_MSG_COM_ERR & Chr(13) & Chr(10) & ErrStr, My.Application.Info.ProductName, MessageBoxButtons.RetryCancel, MessageBoxIcon.Error)
                        Case DialogResult.Cancel
                            Exit Do
                        Case DialogResult.Abort
                            Exit Do
                        Case DialogResult.Retry

                        Case Else
                            Exit Do
                    End Select
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If

        Loop

        Return (Ret)

    End Function

    ''' <summary>
    ''' Has the formatter build the command, exchanges it through Cmnd, then lets the formatter
    ''' parse the decoded bytes into the ByRef outputs. Returns False without sending anything if
    ''' the command cannot be built.
    ''' </summary>
    Public Function fncGetDeviceInfo(ByRef Did As Byte, ByRef Version As Decimal, ByRef SerialNum As String,
                                           Optional ByVal TimeOut As Double = C_DEF_RECVING_TIMEOUT,
                                           Optional ByVal lRetry As Long = C_DEF_RETRY,
                                           Optional ByVal ErrMsg As EN_ERR_MSG = EN_ERR_MSG.MSG_ON,
                                           Optional ByVal CnstTimeout As Long = C_DEF_CONNECT_TIMEOUT) As Boolean
        Dim bRet As Boolean = False

        Dim ComData As String = ""
        Dim rtn_recv As String = ""

        Dim Data() As Byte

        ' Starts as an empty array so Data is not Nothing even when Cmnd fails before decoding.
        Data = Array.CreateInstance(GetType(Byte), 0)

        If CmndFormat.fncGetCmd_DeviceInfo(ComData) = True Then
            If Cmnd(ComData, rtn_recv, Data, TimeOut, lRetry, ErrMsg, True, CnstTimeout) = True Then
                bRet = CmndFormat.fncGetDeviceInfo(Data, Did, Version, SerialNum)
            End If
        End If


        Return (bRet)

    End Function

    ''' <summary>
    ''' Same build, exchange and parse sequence as fncGetDeviceInfo, returning the child count.
    ''' </summary>
    Public Function fncGetChildNum(ByRef ChildNum As Byte,
                                    Optional ByVal TimeOut As Double = C_DEF_RECVING_TIMEOUT,
                                    Optional ByVal lRetry As Long = C_DEF_RETRY,
                                    Optional ByVal ErrMsg As EN_ERR_MSG = EN_ERR_MSG.MSG_ON,
                                    Optional ByVal CnstTimeout As Long = C_DEF_CONNECT_TIMEOUT) As Boolean

        Dim bRet As Boolean = False

        Dim ComData As String = ""
        Dim rtn_recv As String = ""

        Dim Data() As Byte

        Data = Array.CreateInstance(GetType(Byte), 0)

        If CmndFormat.fncGetCmd_ChildNum(ComData) = True Then
            If Cmnd(ComData, rtn_recv, Data, TimeOut, lRetry, ErrMsg, True, CnstTimeout) = True Then
                bRet = CmndFormat.fncGetChildNum(Data, ChildNum)
            End If
        End If


        Return (bRet)

    End Function

    ''' <summary>
    ''' NodeNo picks which child the command asks about; its identifiers come back through the ByRef
    ''' outputs.
    ''' </summary>
    Public Function fncGetChildInfo(ByVal NodeNo As Byte, ByRef MacAdrs As ULong, ByRef Did As Byte, ByRef Sid As Byte,
                                    Optional ByVal TimeOut As Double = C_DEF_RECVING_TIMEOUT,
                                    Optional ByVal lRetry As Long = C_DEF_RETRY,
                                    Optional ByVal ErrMsg As EN_ERR_MSG = EN_ERR_MSG.MSG_ON,
                                    Optional ByVal CnstTimeout As Long = C_DEF_CONNECT_TIMEOUT) As Boolean
        Dim bRet As Boolean = False

        Dim ComData As String = ""
        Dim rtn_recv As String = ""

        Dim Data() As Byte

        Data = Array.CreateInstance(GetType(Byte), 0)

        If CmndFormat.fncGetCmd_ChildInfo(ComData, NodeNo) = True Then
            If Cmnd(ComData, rtn_recv, Data, TimeOut, lRetry, ErrMsg, True, CnstTimeout) = True Then
                bRet = CmndFormat.fncGetChildInfo(Data, MacAdrs, Did, Sid)
            End If
        End If


        Return (bRet)

    End Function

    ''' <summary>
    ''' The reply is parsed by the same formatter routine that fncGetChildNum uses.
    ''' </summary>
    Public Function fncGetChildOffset(ByRef ChildOffset As Byte,
                                    Optional ByVal TimeOut As Double = C_DEF_RECVING_TIMEOUT,
                                    Optional ByVal lRetry As Long = C_DEF_RETRY,
                                    Optional ByVal ErrMsg As EN_ERR_MSG = EN_ERR_MSG.MSG_ON,
                                    Optional ByVal CnstTimeout As Long = C_DEF_CONNECT_TIMEOUT) As Boolean

        Dim bRet As Boolean = False

        Dim ComData As String = ""
        Dim rtn_recv As String = ""

        Dim Data() As Byte

        Data = Array.CreateInstance(GetType(Byte), 0)

        If CmndFormat.fncGetCmd_ChildOffset(ComData) = True Then
            If Cmnd(ComData, rtn_recv, Data, TimeOut, lRetry, ErrMsg, True, CnstTimeout) = True Then
                bRet = CmndFormat.fncGetChildNum(Data, ChildOffset)
            End If
        End If


        Return (bRet)

    End Function

    ''' <summary>
    ''' Ret starts as ERR_MEAS, which covers both a command that cannot be built and a failed
    ''' exchange; ERR_HARD replaces it only when Cmnd reports a device error response.
    ''' </summary>
    Public Function fncGetMeasVal(ByVal Did As Byte, ByVal Sid As Byte, ByVal NodeNum As Byte, ByRef CHData() As clsMeasCH,
                                             Optional ByVal TimeOut As Double = C_DEF_RECVING_TIMEOUT,
                                             Optional ByVal lRetry As Long = C_DEF_RETRY,
                                             Optional ByVal ErrMsg As EN_ERR_MSG = EN_ERR_MSG.MSG_ON,
                                             Optional ByVal CnstTimeout As Long = C_DEF_CONNECT_TIMEOUT) As EN_MEAS_RSLT

        Dim Ret As EN_MEAS_RSLT = EN_MEAS_RSLT.ERR_MEAS

        Dim ComData As String = ""
        Dim rtn_recv As String = ""

        Dim Data() As Byte

        Data = Array.CreateInstance(GetType(Byte), 0)

        ' Cleared first so a HardErr value of True reflects only this exchange.
        HardErr = False

        If CmndFormat.fncGetCmd_MeasVal(ComData, Did, Sid, NodeNum) = True Then
            If Cmnd(ComData, rtn_recv, Data, TimeOut, lRetry, ErrMsg, True, CnstTimeout) = True Then
                Ret = CType(CmndFormat.fncGetMeasVal(Data, CHData), clsDevice.EN_MEAS_RSLT)
            Else
                If HardErr = True Then
                    Ret = EN_MEAS_RSLT.ERR_HARD
                End If
            End If
        End If


        Return (Ret)

    End Function

    ''' <summary>
    ''' Each attempt connects, sends, receives, and succeeds only if both the grammar-check code and
    ''' the response code are zero. The Finally block disconnects after every attempt, and an
    ''' exception counts as a failed attempt. With Retry 3 there are four attempts and, if all fail,
    ''' four 500 ms pauses, including one after the last. res keeps the last response received, or
    ''' the caller's object if none arrived.
    ''' </summary>
    Private Function ExecuteEQUOCommand(ByVal strHost As String, ByVal intPort As Integer, _
                                  ByVal cmd As EQUO.Net.Packet.EQUOCommand, ByRef res As EQUO.Net.Packet.EQUOResponce, _
                                        Optional ByVal Timeout As Double = 3000, Optional ByVal Retry As Long = 3) As Boolean

        Dim cnct As New EQUO.Net.EQUOClient(strHost, intPort)

        Dim i As Long
        Dim bRet As Boolean = False

        For i = 0 To Retry
            Try

                cnct.Connect(Timeout)

                cnct.SendCommand(cmd, Timeout)

                res = cnct.RecvResponce(Timeout)

                If (res.GrammerCheckCode = 0) And (res.ResponceCode = 0) Then
                    bRet = True
                    Exit For
                End If

            Catch ex As Exception

            Finally
                cnct.Disconnect()
            End Try

            If bRet = False Then
                System.Threading.Thread.Sleep(500)
            End If
        Next

        Return bRet

    End Function

    Public Function fncRS(ByVal strHost As String, ByVal intPort As Integer, ByRef equoRes As EQUO.Net.Packet.EQUOResponceS_RS, _
                Optional ByVal Timeout As Double = 3000, Optional ByVal Retry As Long = 3) As Boolean
        Dim cmd As New EQUO.Net.Packet.EQUOCommandS_RS()
        ' Pre-built response object; equoRes receives it unchanged if no reply is ever read.
        Dim res As EQUO.Net.Packet.EQUOResponce = New EQUO.Net.Packet.EQUOResponceS_RS(0, 0, 65535, 255, _
                                                                                       65535, 255, 255)
        Dim bRet As Boolean = False

        bRet = ExecuteEQUOCommand(strHost, intPort, cmd, res, Timeout, Retry)

        equoRes = res

        Return bRet

    End Function

    Public Function fncStartRec(ByVal strHost As String, ByVal intPort As Integer, _
             Optional ByVal Timeout As Double = 3000, Optional ByVal Retry As Long = 3) As Boolean
        Dim cmd As New EQUO.Net.Packet.EQUOCommandC_STARTREC()
        ' The response object only satisfies the call; success is reported solely by the Boolean.
        Dim res As EQUO.Net.Packet.EQUOResponce = New EQUO.Net.Packet.EQUOResponceC_STARTREC(0, 0)
        Dim bRet As Boolean = False

        bRet = ExecuteEQUOCommand(strHost, intPort, cmd, res, Timeout, Retry)

        Return bRet

    End Function

    Public Function fncStopRec(ByVal strHost As String, ByVal intPort As Integer, _
         Optional ByVal Timeout As Double = 3000, Optional ByVal Retry As Long = 3) As Boolean
        Dim cmd As New EQUO.Net.Packet.EQUOCommandC_STOPREC()
        Dim res As EQUO.Net.Packet.EQUOResponce = New EQUO.Net.Packet.EQUOResponceC_STOPREC(0, 0)
        Dim bRet As Boolean = False

        bRet = ExecuteEQUOCommand(strHost, intPort, cmd, res, Timeout, Retry)

        Return bRet

    End Function

    Public Function fncGetChannelNum(ByVal strHost As String, ByVal intPort As Integer, _
         ByRef intChannelNum As Integer, _
         Optional ByVal Timeout As Double = 3000, Optional ByVal Retry As Long = 3) As Boolean

        Dim cmd As New EQUO.Net.Packet.EQUOCommandS_R(0, 7)
        Dim res As EQUO.Net.Packet.EQUOResponceS_R = New EQUO.Net.Packet.EQUOResponceS_R(0, 0)
        Dim bRet As Boolean = False

        ' Left at zero when the exchange fails.
        intChannelNum = 0

        bRet = ExecuteEQUOCommand(strHost, intPort, cmd, res, Timeout, Retry)

        If bRet Then

            ' Reverses the payload in place so that bytes sent most-significant first read
            ' correctly on a little-endian machine: 00 00 00 08 becomes 08 00 00 00, which
            ' converts to 8. Only the first four bytes after reversing are read.
            Array.Reverse(res.Data)
            intChannelNum = BitConverter.ToInt32(res.Data, 0)

        End If

        Return bRet
    End Function
End Class
