' Samples measurement values from a set of devices on a background thread, keeping a current-value
' table per channel and a double-buffered history of samples. StartTimer launches a loop that,
' once per sampling interval, starts one BackgroundWorker per device. Each worker queries its
' device under a named mutex with bounded retries and merges the result into the shared channel
' table through SetMeasCh. When every worker has reported completion, the loop copies the table
' into the active one of two ring buffers; reading Buffer returns a copy and asks the loop to swap
' buffers before its next write. RS, StartRec and StopRec separately send status and recording
' commands to devices whose parent node has particular IDs.
Option Explicit On

Imports System.ComponentModel
Imports System.Threading

Public Class clsMeasure
    Public Event EventMeasStart()
    Public Event EventMeasStop()

    ''' <summary>
    ''' Sample is stored before CHNum and TimeOut are set, and the TimeOut setter derives the error
    ''' and retry caps. With the default channel count of 0, no channel arrays or buffers exist
    ''' until CHNum is set to a positive value.
    ''' </summary>
    Public Sub New(Optional ByVal chNum As Integer = C_DEF_CHNUM, Optional ByVal sample As Integer = C_DEF_SAMPLE, Optional ByVal timeOut As Long = C_DEF_MEAS_TIMEOUT)
        m_Sample = CUInt(sample)
        Me.CHNum = chNum
        Me.TimeOut = timeOut
    End Sub

#Region "API Serve"
    Private Declare Ansi Function timeGetTime Lib "winmm.dll" () As Integer
    Private Declare Ansi Function timeBeginPeriod Lib "winmm.dll" (ByVal uPeriod As Integer) As Integer
    Private Declare Ansi Function timeEndPeriod Lib "winmm.dll" (ByVal uPeriod As Integer) As Integer
#End Region

#Region "Constant"
    Private Const C_DEF_SAMPLE As Integer = 1000
    Private Const C_DEF_CHNUM As Integer = 0
    Private Const C_DEF_MEAS_TIMEOUT As Integer = 500
    Private Const C_DEF_MEAS_RETRY As Integer = 1
    Private Const C_RETRY_MAX As Integer = 59 '接続失敗時のリトライ回数上限
    Private Const C_CH_ERROR_MAX As Integer = 60 '受信エラー累積上限
    Private Const C_CNCT_TIMEOUT_OFFSET As Integer = 200

    Private Const C_BUFFER_MAX As Integer = 128
    Private Const C_CANSEL_TIMEOUT As Integer = 10000   'キャンセルタイムアウトms
    Private Const C_DUMMY_MEAS_TIME As Integer = 5000   'RS時の計測インターバル
    Private Const C_SENSOR_TIMEOUT As Integer = 10000   'RS時の計測インターバル
    '特殊計測データの定数定義'
    Private Const C_MEASVAL_NON As Long = 2147483646
    ''' <summary>
    ''' Reserved measurement values at the top of the Integer range. SetMeasCh writes the
    ''' not-measured value for NON_MEAS results and the hardware-error value for ERR_HARD results.
    ''' The error value equals Integer.MaxValue, which is also what a cleared or failed channel
    ''' receives.
    ''' </summary>
    Private Const C_MEASVAL_ERR As Long = 2147483647
    Private Const C_MEASVAL_HERR As Long = 2147483645
#End Region

#Region "Structure"
    ''' <summary>
    ''' One cell of a history buffer. Header packs RSSI and Dcml, and Alarm sums the alarm flags
    ''' with DeviceErr (see SetBuffer).
    ''' </summary>
    Public Structure BufferData
        Public Sub New(ByVal measVal As Integer, ByVal header As Byte, ByVal alarm As Byte)
            Me.MeasVal = measVal
            Me.Header = header
            Me.Alarm = alarm
        End Sub
        Public Property MeasVal() As Integer
        Public Property Header() As Byte
        Public Property Alarm() As Byte
    End Structure

    ''' <summary>
    ''' The values of A, B and ALL match the Mode argument accepted by ClearBuffer: 0 clears A, 1
    ''' clears B and 255 clears both.
    ''' </summary>
    Private Enum E_SELECT_BUFF
        A = 0
        B = 1
        ALL = 255
    End Enum
#End Region
#Region "private member"
    Private m_MeasCondition As Boolean = False  '計測状況（ True:計測中  False:計測停止中）
    Private m_Sample As UInteger 'サンプリングTime
    Private m_CHInfo() As clsMeasCH 'chTemp'
    Private m_CHError() As Integer
    ''' <summary>
    ''' Both buffers are C_BUFFER_MAX rows by channel count, indexed (sample row, channel number -
    ''' 1).
    ''' </summary>
    Private m_Buffer_A(,) As BufferData
    Private m_Buffer_B(,) As BufferData

    Private m_Device() As clsDevice 'デバイス'
    Private m_Network() As clsNetwork
    Private m_ChNum As Integer
    Private m_TimeOut As Long
    Private m_Retry As Long
    Private m_CnctTimeOut As Long

    Dim work As Thread
    Dim workCansel As Boolean
    Dim bwMeasure() As BackgroundWorker
    Dim blnComplete() As Boolean

    ''' <summary>
    ''' Set by a read of Buffer and consumed by DoWork, which flips m_SelectBuff before its next
    ''' write.
    ''' </summary>
    Dim blnSwitchFlag As Boolean = False

    Dim m_SelectBuff As E_SELECT_BUFF
    Dim m_Counter_A As Integer = 0
    Dim m_Counter_B As Integer = 0
    Dim m_StartAdrs As Integer
    Dim m_EndAdrs As Integer

    ''' <summary>
    ''' The mutex is named, so it serializes device queries across all workers and across any
    ''' process that opens the same name. It is created without initial ownership.
    ''' </summary>
    Private mtx As New System.Threading.Mutex(False, "ESM_Mutex")

    Private m_Cansel As Boolean = False     '閉じる処理中フラグ

    Private SamplingFile As System.IO.StreamWriter
    Private MutexTestFile As System.IO.StreamWriter
    Private TestCnt As Long = 0

    ''' <summary>
    ''' These caps are recomputed by the TimeOut setter, so the constants only hold until TimeOut is
    ''' assigned.
    ''' </summary>
    Private m_RetryMax As Integer = C_RETRY_MAX         'リトライ回数上限
    Private m_CHErrMax As Integer = C_CH_ERROR_MAX      '受信アラーム上限

#End Region

#Region "Public Member"
#Region "Main"
    Public Property Device() As clsDevice()
        Get
            Return m_Device
        End Get
        Set(ByVal value As clsDevice())
            m_Device = value
        End Set
    End Property
    Public Property Network() As clsNetwork()
        Get
            Return m_Network
        End Get
        Set(ByVal value As clsNetwork())
            m_Network = value
        End Set
    End Property
    Public ReadOnly Property MeasCondition() As Boolean
        Get
            Return m_MeasCondition
        End Get
    End Property
    Public Property Sample() As UInteger
        Get
            Return m_Sample
        End Get
        Set(ByVal value As UInteger)
            m_Sample = value
        End Set
    End Property
#End Region

#Region "Measurement Data"
    Public Property CHNum() As Integer
        Get
            Return m_ChNum
        End Get
        Set(ByVal value As Integer)
            ' Any assignment rebuilds every channel object and both buffers, discarding collected
            ' data. A value of 0 or less leaves m_CHInfo, m_CHError and the buffers as Nothing.
            m_ChNum = value
            m_CHInfo = Nothing
            m_CHError = Nothing
            If m_ChNum > 0 Then
                ReDim m_CHInfo(m_ChNum - 1)
                For I = LBound(m_CHInfo) To UBound(m_CHInfo)
                    m_CHInfo(I) = New clsMeasCH
                Next I
                ReDim m_CHError(m_ChNum - 1)
                ReDim m_Buffer_A(C_BUFFER_MAX - 1, m_ChNum - 1)
                ReDim m_Buffer_B(C_BUFFER_MAX - 1, m_ChNum - 1)
                ClearBuffer(&HFF)
            End If
        End Set
    End Property
    Default Public Property CHInfo(ByVal Index As Integer) As clsMeasCH
        Get
            Return m_CHInfo(Index)
        End Get
        Set(ByVal value As clsMeasCH)
            ' The supplied object is stored and then its measurement fields and error count are
            ' reset, so the caller's object is modified. Fields not touched by InitCHMeasInfo are
            ' kept.
            m_CHInfo(Index) = value
            InitCHMeasInfo(Index)
        End Set
    End Property
#End Region

#Region "Measure Property"
    Public Property TimeOut() As Long
        Get
            Return m_TimeOut
        End Get
        Set(ByVal value As Long)
            m_TimeOut = value
            ' The cap is the number of timeouts that fit in 30 seconds: TimeOut 500 gives 60
            ' errors and 59 retries. TimeOut must be positive, because 0 makes the division
            ' infinite and CInt then fails.
            m_CHErrMax = CInt(30000 / (value))
            m_RetryMax = m_CHErrMax - 1
        End Set
    End Property
#End Region

#Region "Buffer Data"
    Public ReadOnly Property Buffer() As Array
        Get
            ' Returns a copy of the buffer DoWork is currently filling and resets that buffer's
            ' counter. The read also sets blnSwitchFlag, so reading is not idempotent: the next
            ' sample goes to the other buffer.
            If m_SelectBuff = E_SELECT_BUFF.A Then
                Buffer = m_Buffer_A.Clone
                m_Counter_A = 0
            Else
                Buffer = m_Buffer_B.Clone
                m_Counter_B = 0
            End If
            blnSwitchFlag = True
        End Get
    End Property
    ''' <summary>
    ''' Reports how many rows the active buffer has received since it was last read. The count wraps
    ''' to 0 at C_BUFFER_MAX.
    ''' </summary>
    Public ReadOnly Property Counter() As Integer
        Get
            If m_SelectBuff = E_SELECT_BUFF.A Then
                Return m_Counter_A
            Else
                Return m_Counter_B
            End If
        End Get
    End Property
#End Region
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' MeasVal is reset to Integer.MaxValue, the same value SetMeasCh uses for a channel that has
    ''' exceeded its error cap.
    ''' </summary>
    Private Sub InitCHMeasInfo(ByVal Index As Integer)
        m_CHInfo(Index).MeasVal = Integer.MaxValue
        For I As Integer = 0 To 3
            m_CHInfo(Index).Alarm(I) = 0
        Next 'I
        m_CHInfo(Index).Dcml = 0
        m_CHInfo(Index).DeviceErr = 0
        m_CHInfo(Index).RSSI = 0
        m_CHError(Index) = 0
    End Sub
#End Region


    ''' <summary>
    ''' A Mode other than 0, 1 or 255 clears neither buffer. Every mode still resets all channel
    ''' values and error counts.
    ''' </summary>
    Public Sub ClearBuffer(Optional ByVal Mode As Integer = &HFF)
        If (Mode = 255 Or Mode = 0) Then
            If Not m_Buffer_A Is Nothing Then
                Array.Clear(m_Buffer_A, 0, m_Buffer_A.Length)
                m_Counter_A = 0
            End If
        End If
        If (Mode = 255 Or Mode = 1) Then
            If Not m_Buffer_B Is Nothing Then
                Array.Clear(m_Buffer_B, 0, m_Buffer_B.Length)
                m_Counter_B = 0
            End If
        End If
        For I As Integer = LBound(m_CHInfo) To UBound(m_CHInfo)
            InitCHMeasInfo(I)
        Next 'I
    End Sub

    ''' <summary>
    ''' The call returns at once when no channels exist. The retry count is fixed from Sample and
    ''' TimeOut at this point, while the sampling interval is re-read by DoWork on every pass.
    ''' </summary>
    Public Sub StartTimer()
        Dim I As Integer

        If CHNum = 0 Then Exit Sub
        RaiseEvent EventMeasStart()

        m_MeasCondition = True  '計測中状態にして排他制御をかける
        ' Computes the number of extra attempts each worker makes per sample.
        SetRetry()
        SetCnctTimeOut()        '計測時のタイムアウト判定時間
        For I = LBound(m_Device) To UBound(m_Device)
            m_Device(I).ErrMsgFlg = True    'エラーメッセージを有効にする
        Next I

        If p_CmndMode = EN_CMNDMODE.TEST Then
            SamplingFile = New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\Sampling.log", True)
            TestCnt = 0
            MutexTestFile = New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\MutexTest" & Format(Now, "yyyyMMddHHmmss") & ".log", True)
        End If

        ' The thread is a background thread, so it does not keep the process alive. Highest
        ' priority helps keep the 1 ms polling loop close to the sampling interval.
        work = New Thread(AddressOf Me.DoWork)
        work.IsBackground = True
        work.Priority = ThreadPriority.Highest
        work.Start()

    End Sub
    Public Sub StopTimer()
        If Not m_MeasCondition Then Exit Sub

        Try
            'スレッドの終了待ち
            workCansel = True
            ' Waits up to C_CANSEL_TIMEOUT ms for DoWork to see workCansel and set m_Cansel. After
            ' that the thread is aborted either way, unless StopTimer runs on that thread.
            Dim dblNow As Double = fnctimeGetTimeDbl()
            Do While Not m_Cansel
                Thread.Sleep(10)
                If fncSbtTime(dblNow, fnctimeGetTimeDbl()) >= C_CANSEL_TIMEOUT Then Exit Do
            Loop
            'サンプリングのリセットテスト：BackgroundWorkerのカウントをリセットする
            If Thread.CurrentThread IsNot work Then work.Abort()
            ' The flag is reset so the next StartTimer and DoWork cycle waits again.
            m_Cansel = False
            If p_CmndMode >= EN_CMNDMODE.TEST Then
                SamplingFile.Close()            'タイムテスト後始末(閉じる)
                MutexTestFile.Close()           'タイムテスト後始末MutexTest(閉じる)
            End If
            Dim I As Integer
            For I = LBound(m_Device) To UBound(m_Device)
                m_Device(I).ErrMsgFlg = False    'エラーメッセージを無効にする
            Next I
            ' The flag is cleared before EventMeasStop so that handlers see the stopped state.
            m_MeasCondition = False
            RaiseEvent EventMeasStop()

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)

        End Try

    End Sub
    ''' <summary>
    ''' Polls every 1 ms and starts a sample round when Sample milliseconds have passed since the
    ''' previous round started, or at once on the first pass. The cancel flag is checked only
    ''' between rounds, so a stop can wait for a full round to finish.
    ''' </summary>
    Private Sub DoWork()
        Dim blnFirst As Boolean = True
        Dim I As Integer
        Dim dblStartTime As Double = 0

        workCansel = False
        ' Raises the system timer resolution to 1 ms so that Sleep(1) and timeGetTime are
        ' fine-grained enough for the interval check.
        timeBeginPeriod(1)
        Try
            Do
                Thread.Sleep(1)
                If blnFirst Or fncSbtTime(dblStartTime, fnctimeGetTimeDbl()) >= m_Sample Then
                    If p_CmndMode = EN_CMNDMODE.TEST Then
                        SamplingFile.WriteLine(fnctimeGetTimeDbl())
                    End If
                    If blnFirst Then
                        blnFirst = False
                    End If
                    ' The start time is taken before the devices are queried, so intervals run
                    ' start to start. If a round takes longer than Sample, the next round begins
                    ' right after it.
                    dblStartTime = fnctimeGetTimeDbl()

                    ReDim bwMeasure(UBound(m_Device))
                    ReDim blnComplete(UBound(m_Device))
                    For I = LBound(bwMeasure) To UBound(bwMeasure)
                        bwMeasure(I) = New BackgroundWorker
                        AddHandler bwMeasure(I).DoWork, AddressOf bwMeasure_DoWork
                        AddHandler bwMeasure(I).RunWorkerCompleted, AddressOf bwMeasure_RunWorkerCompleted
                        If Not bwMeasure(I).IsBusy Then
                            bwMeasure(I).RunWorkerAsync(I)
                        End If
                    Next I

                    '全デバイスの計測完了待ち
                    Do
                        Thread.Sleep(1)
                        For I = LBound(blnComplete) To UBound(blnComplete)
                            If Not blnComplete(I) Then Exit For
                        Next I
                    Loop Until I = blnComplete.Length

                    ' The buffer switch happens only after all device results for this round have
                    ' been merged, so a round is written to a single buffer.
                    If blnSwitchFlag Then
                        blnSwitchFlag = False
                        If m_SelectBuff = E_SELECT_BUFF.A Then
                            m_SelectBuff = E_SELECT_BUFF.B
                        Else
                            m_SelectBuff = E_SELECT_BUFF.A
                        End If
                    End If

                    If m_SelectBuff = E_SELECT_BUFF.A Then
                        SetBuffer(m_Counter_A, m_CHInfo, m_Buffer_A)
                    Else
                        SetBuffer(m_Counter_B, m_CHInfo, m_Buffer_B)
                    End If

                    ' The row index wraps from 127 back to 0, overwriting the oldest rows if
                    ' Buffer is not read within 128 samples.
                    If m_SelectBuff = E_SELECT_BUFF.A Then
                        m_Counter_A += 1
                        If m_Counter_A = C_BUFFER_MAX Then
                            m_Counter_A = 0
                        End If
                    Else
                        m_Counter_B += 1
                        If m_Counter_B = C_BUFFER_MAX Then
                            m_Counter_B = 0
                        End If
                    End If
                End If

                If workCansel Then
                    m_Cansel = True
                    Exit Do
                End If
            Loop
        Catch ex As ThreadAbortException
            ' The abort raised by StopTimer arrives here and ends the thread.
            Exit Sub
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
            ' m_Cansel is set first so that the wait loop in StopTimer ends at once. Because
            ' StopTimer then runs on this thread, it does not abort it.
            m_Cansel = True
            StopTimer()
        End Try
        timeEndPeriod(1)
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread for one device, whose index is passed as the argument. It also
    ''' returns that index as the result so the completion handler can mark the right slot.
    ''' </summary>
    Private Sub bwMeasure_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        subSetLanguage(p_Language)
        Dim bytDid As Byte
        Dim I As Integer
        Dim ChData() As clsMeasCH
        Dim intIndex As Integer = CInt(e.Argument)
        blnComplete(intIndex) = False
        e.Result = intIndex
        Dim intChildNum As Integer
        Dim bytNWNo As Byte
        Dim MeasRslt As clsDevice.EN_MEAS_RSLT
        Dim bytSid As Byte
        Dim blnOwned As Boolean = False

        Try
            ' The network entry supplies the addresses for the query. One channel object is
            ' created per network channel and tagged with the network number, which SetMeasCh
            ' later uses to match stored channels.
            bytNWNo = CByte(m_Network(intIndex).NWNo)
            bytDid = m_Network(intIndex).ParentNodeInfo.Did
            bytSid = m_Network(intIndex).ParentNodeInfo.Sid
            intChildNum = m_Network(intIndex).ChildNodeNum
            ReDim ChData(m_Network(intIndex).ChNum - 1)
            For I = LBound(ChData) To UBound(ChData)
                ChData(I) = New clsMeasCH
                ChData(I).NWNo = bytNWNo
            Next I

            ' Up to m_Retry + 1 attempts are made. For example, Sample 1000 and TimeOut 500 give
            ' m_Retry 1, so two attempts of at most 500 ms each fill one interval.
            For I = 0 To CInt(m_Retry)
                ' Only one device is queried at a time, so attempts from all workers are
                ' serialized.
                mtx.WaitOne()
                blnOwned = True
                If p_CmndMode = EN_CMNDMODE.TEST Then
                    TestCnt += 1
                    If m_Device(intIndex).Protocol = clsDevice.EN_PROTOCOL.TCPIP Then
                        MutexTestFile.WriteLine(CStr(TestCnt) & "," & Now.ToString & "," & CStr(fnctimeGetTimeDbl()) & ",Mutex実行：" & m_Device(intIndex).IPAddress)
                    Else
                        MutexTestFile.WriteLine(CStr(TestCnt) & "," & Now.ToString & "," & CStr(fnctimeGetTimeDbl()) & ",Mutex実行：" & m_Device(intIndex).COMNum)
                    End If
                End If
                MeasRslt = m_Device(intIndex).fncGetMeasVal(bytDid, bytSid, CByte(intChildNum), ChData, m_TimeOut, 0, clsDevice.EN_ERR_MSG.MSG_OFF, m_TimeOut)
                ' The mutex is released after each attempt, and the 1 ms sleep lets another worker
                ' take it before this worker retries.
                blnOwned = False
                mtx.ReleaseMutex()
                Thread.Sleep(1)
                ' Only ERR_MEAS triggers a retry. OK, NON_MEAS, ERR_HARD and any other result are
                ' passed on as they are.
                If MeasRslt <> clsDevice.EN_MEAS_RSLT.ERR_MEAS Then Exit For
            Next I
            SetMeasCh(ChData, MeasRslt)
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
            ' blnOwned is true only while fncGetMeasVal holds the mutex, so the release here
            ' matches exactly one wait.
            If blnOwned Then mtx.ReleaseMutex()
            StopTimer()
        End Try
    End Sub
    Private Sub bwMeasure_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.ToString)
            Dim strLogDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\OMRON\ESM"
            Using sw As New System.IO.StreamWriter(System.IO.Path.Combine(strLogDir, "omronlog.txt"), True)
                sw.WriteLine(DateTime.Now.ToString)
                sw.WriteLine(e.Error.ToString)
                sw.WriteLine()
            End Using
        ElseIf Not e.Cancelled Then
            ' The slot is marked only when no error was reported and the work was not cancelled,
            ' which is what the wait loop in DoWork checks.
            blnComplete(CInt(e.Result)) = True
        End If
    End Sub
    ''' <summary>
    ''' Merges one device's results into the shared channel table. On OK each channel is matched
    ''' individually; for every other outcome, every stored channel with the same network number as
    ''' the first result entry is updated together.
    ''' </summary>
    Private Sub SetMeasCh(ByVal CHData() As clsMeasCH, ByVal MeasRslt As clsDevice.EN_MEAS_RSLT)
        Dim chOldIndex As Integer
        Dim DeviceType As Byte
        Dim I As Integer

        Select Case MeasRslt
            Case clsDevice.EN_MEAS_RSLT.OK
                For iCount = LBound(CHData) To UBound(CHData)
                    For chOldIndex = LBound(m_CHInfo) To UBound(m_CHInfo)
                        DeviceType = Me.CHInfo(chOldIndex).Did
                        ' Stored device IDs &HC0 to &HC2 are compared as 99, so a reported Did of
                        ' 99 matches channels registered under any of those three IDs.
                        If DeviceType = &HC0 Or DeviceType = &HC1 Or DeviceType = &HC2 Then
                            DeviceType = 99
                        End If

                        '現在測定中のch情報の内更新するch情報と一致するch情報を検索する
                        If CHData(iCount).NWNo = m_CHInfo(chOldIndex).NWNo _
                            And CHData(iCount).Did = DeviceType _
                            And CHData(iCount).Sid = m_CHInfo(chOldIndex).Sid _
                            And CHData(iCount).MeasKind = m_CHInfo(chOldIndex).MeasKind Then

                            '受信できたのでエラーカウントを0にする
                            m_CHError(chOldIndex) = 0
                            '該当のchの情報を更新する
                            m_CHInfo(chOldIndex).MeasVal = CHData(iCount).MeasVal
                            For I = 0 To 3
                                m_CHInfo(chOldIndex).Alarm(I) = CHData(iCount).Alarm(I)
                            Next
                            m_CHInfo(chOldIndex).Dcml = CHData(iCount).Dcml
                            m_CHInfo(chOldIndex).DeviceErr = CHData(iCount).DeviceErr
                            m_CHInfo(chOldIndex).RSSI = CHData(iCount).RSSI
                        End If
                    Next 'chOldIndex
                Next iCount
            ' A not-measured result is not counted as a communication error: the counter is
            ' cleared and the channel shows the reserved not-measured value.
            Case clsDevice.EN_MEAS_RSLT.NON_MEAS        '未計測の場合はエラーカウントを更新せず測定データを未計測にする。
                For chOldIndex = LBound(m_CHInfo) To UBound(m_CHInfo)
                    If CHData(LBound(CHData)).NWNo = m_CHInfo(chOldIndex).NWNo Then
                        'エラーカウントをクリア
                        m_CHError(chOldIndex) = 0
                        '未測定なのでMeasValに未計測を設定
                        m_CHInfo(chOldIndex).MeasVal = C_MEASVAL_NON
                        For I = 0 To 3
                            m_CHInfo(chOldIndex).Alarm(I) = 0
                        Next
                        m_CHInfo(chOldIndex).Dcml = 0
                        m_CHInfo(chOldIndex).DeviceErr = 0
                        m_CHInfo(chOldIndex).RSSI = 0
                    End If
                Next 'chOldIndex
            ' A hardware error also clears the error counter, so the channel shows the
            ' hardware-error value immediately instead of waiting for the cap.
            Case clsDevice.EN_MEAS_RSLT.ERR_HARD
                For chOldIndex = LBound(m_CHInfo) To UBound(m_CHInfo)
                    If CHData(LBound(CHData)).NWNo = m_CHInfo(chOldIndex).NWNo Then
                        '測定エラーなので内容クリアと測定エラー値の設定のみ実施
                        m_CHError(chOldIndex) = 0
                        m_CHInfo(chOldIndex).MeasVal = C_MEASVAL_HERR
                        For I = 0 To 3
                            m_CHInfo(chOldIndex).Alarm(I) = 0
                        Next
                        m_CHInfo(chOldIndex).Dcml = 0
                        m_CHInfo(chOldIndex).DeviceErr = 0
                        m_CHInfo(chOldIndex).RSSI = 0
                    End If
                Next 'chOldIndex
            ' Communication failures accumulate one count per attempt made. Until the cap is
            ' reached, the channel keeps its last good value.
            Case Else
                For chOldIndex = LBound(m_CHInfo) To UBound(m_CHInfo)
                    If (CHData(LBound(CHData)).NWNo = m_CHInfo(chOldIndex).NWNo) Then
                        ' With TimeOut 500 and Sample 1000, each failed round adds 2 against a cap
                        ' of 60. The channel therefore switches to the error value after 30 failed
                        ' rounds, about 30 seconds.
                        If m_CHError(chOldIndex) < m_CHErrMax Then
                            m_CHError(chOldIndex) += m_Retry + 1
                        End If
                        If m_CHError(chOldIndex) >= m_CHErrMax Then
                            m_CHInfo(chOldIndex).MeasVal = Integer.MaxValue
                            '測定エラーなので内容クリアと測定エラー値の設定のみ実施
                            For I = 0 To 3
                                m_CHInfo(chOldIndex).Alarm(I) = 0
                            Next
                            m_CHInfo(chOldIndex).Dcml = 0
                            m_CHInfo(chOldIndex).DeviceErr = 0
                            m_CHInfo(chOldIndex).RSSI = 0
                        End If
                    End If
                Next 'chOldIndex
        End Select
    End Sub
    ''' <summary>
    ''' Writes one row: every channel goes into column CHNo - 1, so CHNo is 1-based and must not
    ''' exceed the channel count.
    ''' </summary>
    Private Sub SetBuffer(ByVal Cnt As Integer, ByVal ChData() As clsMeasCH, ByRef Buffer(,) As BufferData)

        For iCount = LBound(ChData) To UBound(ChData)
            With ChData(iCount)
                Dim BD As BufferData
                Dim MV As Integer = .MeasVal
                ' RSSI takes the upper four bits and Dcml the lower four. For example, RSSI 3 and
                ' Dcml 2 give 50 (&H32).
                Dim ri As Byte = .RSSI * 16 + .Dcml
                ' The alarm byte is the arithmetic sum of the four alarm values and DeviceErr, not
                ' a bit mask built by the code.
                Dim at As Byte = .Alarm(0) + .Alarm(1) + .Alarm(2) + .Alarm(3) + .DeviceErr
                Dim chno As Integer = .CHNo - 1
                BD = New BufferData(MV, ri, at)
                Buffer(Cnt, chno) = BD
            End With 'iCount
        Next iCount
    End Sub

    ''' <summary>
    ''' Fits as many timeout-length attempts into one sampling interval as possible. For example,
    ''' Sample 1000 and TimeOut 300 give 1000 \ 300 - 1 = 2 retries, and a Sample shorter than
    ''' TimeOut gives 0.
    ''' </summary>
    Private Sub SetRetry()
        Try
            If m_Sample >= m_TimeOut Then
                m_Retry = CLng(m_Sample) \ (m_TimeOut) - 1
            Else
                m_Retry = 0
            End If
        Catch ex As Exception
            ' Reached when integer division fails, for example with a TimeOut of 0.
            m_Retry = 1
        End Try
        ' The retry count is capped by the TimeOut-derived limit, 59 for TimeOut 500.
        If m_Retry > m_RetryMax Then m_Retry = m_RetryMax
    End Sub

    Private Sub SetCnctTimeOut()
        Dim iCnt As Integer

        m_CnctTimeOut = m_Sample
        If m_CnctTimeOut > (m_RetryMax + 1) * (m_TimeOut) Then
            m_CnctTimeOut = (m_RetryMax + 1) * (m_TimeOut)
        End If

        iCnt = p_Retry
        ' A retry setting of zero is treated as one so the division never divides by zero. For
        ' example, TimeOut 500 and p_Retry 2 give 250.
        If iCnt = 0 Then iCnt = 1
        m_CnctTimeOut = CLng(m_TimeOut / iCnt)
    End Sub

    ''' <summary>
    ''' timeGetTime returns an unsigned millisecond count, but it is declared here as Integer, so
    ''' values past 2^31 arrive as negative numbers.
    ''' </summary>
    Private Function fnctimeGetTimeDbl() As Double
        Dim dblTime As Double
        Dim lngTime As Long = timeGetTime()

        ' Adding 2^32 restores the unsigned value. For example, -1 becomes 4294967295.
        If lngTime < 0 Then
            dblTime = lngTime
            dblTime += 4294967296.0
        Else
            dblTime = lngTime
        End If
        Return dblTime
    End Function

    Private Function fncSbtTime(ByVal dblSttTime As Double, ByVal dblNowTime As Double) As Double
        ' Handles the counter wrapping past 2^32 between the two readings. For example, a start of
        ' 4294967000 and a now of 200 give 200 + 4294967296 - 4294967000 = 496 ms.
        If dblNowTime - dblSttTime < 0 Then
            dblNowTime += 4294967296.0
        End If
        Dim dblSbt As Double = dblNowTime - dblSttTime
        Return dblSbt
    End Function

    ''' <summary>
    ''' Only networks whose parent ID is 98, 99, 192, 193 or 194 are queried; 192 to 194 are
    ''' &amp;HC0 to &amp;HC2. A single response object is shared by all queried devices.
    ''' </summary>
    Public Function RS(ByRef strStatus As String) As Boolean
        Dim I As Integer
        Dim intCnt As Integer
        Dim Responce As New EQUO.Net.Packet.EQUOResponceS_RS(0, 0, 65535, 255, 65535, 255, 255)
        Dim blnRet As Boolean
        Dim strRet As String = ""

        blnRet = True
        Try
            intCnt = 0
            For I = 0 To UBound(m_Device)
                If m_Network(I).ParentNodeInfo.Did = 98 Or m_Network(I).ParentNodeInfo.Did = 99 Or m_Network(I).ParentNodeInfo.Did = 192 Or m_Network(I).ParentNodeInfo.Did = 193 Or m_Network(I).ParentNodeInfo.Did = 194 Then
                    If Not m_Device(I).fncRS(m_Device(I).IPAddress, m_Device(I).IPPort, Responce, p_TimeOut, p_Retry) Then
                        blnRet = False
                    End If
                    ' Each queried device adds a space and then its IP address, error code,
                    ' status, data count, SD flag and alarm state, all in hex.
                    strRet = strRet & " " & m_Device(I).IPAddress & "," & Hex(Responce.ErrorCode) & "," & Hex(Responce.Status) & "," & Hex(Responce.DataCount) & "," & Hex(Responce.SDExists) & "," & Hex(Responce.AlarmState)
                    intCnt += 1
                End If
            Next I
            ' The status string is the hex device count followed by the entries, for example "2
            ' addr1,... addr2,...". If an exception occurs, strStatus is left unchanged and the
            ' function returns False.
            strStatus = Hex(intCnt) & strRet
        Catch
            blnRet = False
        End Try
        Return blnRet
    End Function

    ''' <summary>
    ''' Sends a recording start to each qualifying device and counts the devices that refuse.
    ''' Progress is reported through the shared progress form.
    ''' </summary>
    Public Function StartRec(ByRef intErrCnt As Integer) As Boolean
        Dim I As Integer
        Dim intCnt As Integer
        Dim blnRet As Boolean = True

        Try
            p_progressFrm.SetProgress(0)
            p_progressFrm.SetVisible(True)
            intCnt = 0
            For I = 0 To UBound(m_Device)
                ' A user cancel ends the loop early, but the failure count gathered so far is
                ' still returned.
                If p_progressFrm.IsCancel() Then
                    p_progressFrm.SetVisible(False)
                    Exit For
                End If
                If m_Network(I).ParentNodeInfo.Did = 98 Or m_Network(I).ParentNodeInfo.Did = 99 Or m_Network(I).ParentNodeInfo.Did = 192 Or m_Network(I).ParentNodeInfo.Did = 193 Or m_Network(I).ParentNodeInfo.Did = 194 Then
                    If Not m_Device(I).fncStartRec(m_Device(I).IPAddress, m_Device(I).IPPort, p_TimeOut, p_Retry) Then
                        intCnt += 1
                        blnRet = False
                    End If
                End If
                ' Progress is the share of devices handled so far. With 4 devices it reports 25,
                ' 50, 75 and 100.
                p_progressFrm.SetProgress(CInt((I + 1) * 100 / (UBound(m_Device) + 1)))
            Next I
            intErrCnt = intCnt
        Catch
            blnRet = False
        Finally
            p_progressFrm.SetVisible(False)
        End Try
        Return blnRet
    End Function

    Public Function StopRec(ByRef intErrCnt As Integer) As Boolean
        Dim I As Integer
        Dim intCnt As Integer
        Dim Responce As New EQUO.Net.Packet.EQUOResponceS_RS(0, 0, 65535, 255, 65535, 255, 255)
        Dim blnRet As Boolean = True

        Try
            p_progressFrm.SetProgress(0)
            p_progressFrm.SetVisible(True)
            intCnt = 0
            For I = 0 To UBound(m_Device)
                If p_progressFrm.IsCancel() Then
                    p_progressFrm.SetVisible(False)
                    Exit For
                End If
                If m_Network(I).ParentNodeInfo.Did = 98 Or m_Network(I).ParentNodeInfo.Did = 99 Or m_Network(I).ParentNodeInfo.Did = 192 Or m_Network(I).ParentNodeInfo.Did = 193 Or m_Network(I).ParentNodeInfo.Did = 194 Then
                    ' A status query is made first: if it fails, no stop is sent and the device
                    ' counts as an error. The stop command uses its own timeout setting.
                    If m_Device(I).fncRS(m_Device(I).IPAddress, m_Device(I).IPPort, Responce, p_TimeOut, p_Retry) Then
                        If Not m_Device(I).fncStopRec(m_Device(I).IPAddress, m_Device(I).IPPort, p_TimeOut_RecStop, p_Retry) Then
                            intCnt += 1
                            blnRet = False
                        End If
                    Else
                        intCnt += 1
                        blnRet = False
                    End If
                End If
                p_progressFrm.SetProgress(CInt((I + 1) * 100 / (UBound(m_Device) + 1)))
            Next I
            intErrCnt = intCnt
        Catch
            blnRet = False
        Finally
            p_progressFrm.SetVisible(False)
        End Try
        Return blnRet
    End Function
End Class
