' Line-framed TCP client for command and response exchanges. PortOpen connects with BeginConnect
' and waits on a ManualResetEvent that CallBackConnect sets, retrying failed attempts until the
' timeout budget is used up. Success leaves a NetworkStream in objNetStream. Cmnd pairs SendData,
' which drops pending input and writes the encoded text, with RcvData, which polls and accumulates
' text until the start text and then the terminator appear or time runs out. Timeouts use the
' winmm millisecond counter, converted to Double and subtracted with wrap-around correction.
' PortOpen must succeed before any send or receive.
Option Explicit On
Imports System.Net.Sockets

Public Class clsTCPClient

    ''------------------------------------------------------------------------------------------------
    ''定数
    ''------------------------------------------------------------------------------------------------
    Const C_DEF_IP_ADDRESS As String = "192.168.0.10"
    Const C_DEF_IP_PORT As Integer = 2323
    Const C_DEF_STARTCHAR As String = Nothing               ''スタート文字列
    ''' <summary>
    ''' A reply counts as complete once this terminator appears after the start text.
    ''' </summary>
    Const C_DEF_ENDCHAR As String = vbNewLine           ''終端文字列
    ''' <summary>
    ''' This also sizes the discard buffer in SendData. RcvData's buffer is one byte larger because
    ''' VB array bounds are inclusive.
    ''' </summary>
    Const C_DEF_RCVDATA_SIZE As Long = 1024&     ''データ受信処理：一度に受信するデータサイズ
    Const C_DEF_RECVING_TIMEOUT As Long = 3000&  ''データ受信処理：受信待ちのタイムアウト時間(msec)
    Const C_DEF_CONNECT_TIMEOUT As Long = 3000&  ''接続処理：接続待ちのタイムアウト時間(msec)

    ''------------------------------------------------------------------------------------------------
    ''API宣言
    ''------------------------------------------------------------------------------------------------
    Private Declare Function timeGetTime Lib "winmm.dll" Alias "timeGetTime" () As Integer

    ''------------------------------------------------------------------------------------------------
    ''変数
    ''------------------------------------------------------------------------------------------------
    Private objClient As New TcpClient
    ''' <summary>
    ''' Assigned only after a successful connect in PortOpen. SendData and RcvData use it without a
    ''' null check, so the port must be open first.
    ''' </summary>
    Private objNetStream As NetworkStream

    Private m_IPAdrs As String
    Private m_IPPort As Integer
    Private m_StartChar As String
    Private m_EndChar As String

    Private bwConnectTimer As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' CallBackConnect signals this when an asynchronous connect attempt finishes, whether it
    ''' succeeded or failed.
    ''' </summary>
    Private evConnect As New Threading.ManualResetEvent(False)
    ''' <summary>
    ''' Holds the exception from the last EndConnect, or Nothing when that attempt succeeded. The
    ''' callback thread writes it, and PortOpen reads it after the event is signalled.
    ''' </summary>
    Private ConnEx As Exception

#Region "コンストラクタ"
    Public Sub New( _
                      Optional ByVal ipAddress As String = C_DEF_IP_ADDRESS, _
                      Optional ByVal ipPort As Integer = C_DEF_IP_PORT, _
                      Optional ByVal startChar As String = C_DEF_STARTCHAR, _
                      Optional ByVal endChar As String = C_DEF_ENDCHAR)

        Me.IPAdrs = ipAddress
        Me.IPPort = ipPort
        Me.StartChar = startChar
        Me.EndChar = endChar

    End Sub
#End Region

#Region "プロパティ"
    Public Property IPAdrs() As String
        Get
            Return m_IPAdrs
        End Get
        Set(ByVal Value As String)
            m_IPAdrs = Value
        End Set
    End Property

    Public Property IPPort() As Integer
        Get
            Return m_IPPort
        End Get
        Set(ByVal Value As Integer)
            m_IPPort = Value
        End Set
    End Property

    Public Property StartChar() As String
        Get
            Return m_StartChar
        End Get
        Set(ByVal Value As String)
            m_StartChar = Value
        End Set
    End Property

    Public Property EndChar() As String
        Get
            Return m_EndChar
        End Get
        Set(ByVal Value As String)
            m_EndChar = Value
        End Set
    End Property
#End Region

#Region "ポートを開く(TCPへの接続)"
    Public Function PortOpen(Optional ByVal TimeOut As Long = C_DEF_CONNECT_TIMEOUT) As Boolean

        Dim dblStartTime As Double
        Dim bRes As Boolean = False
        Dim lngRemainedTime As Long

        ' An existing connection is closed first, so calling PortOpen again reconnects instead of
        ' failing.
        If objClient.Connected Then
            PortClose()
        End If


        Try
            ''タイムアウト時間に達するまで、以下を繰り返し
            dblStartTime = fnctimeGetTimeDbl()
            Do
                ' Resetting before each attempt stops a signal left over from an earlier attempt
                ' from ending this wait at once.
                evConnect.Reset()

                ' Clearing it stops a failure from an earlier attempt being read as the result of
                ' this one.
                ConnEx = Nothing

                ''残りのタイムアウト時間（*402）
                lngRemainedTime = TimeOut - CLng(fncSbtTime(dblStartTime, fnctimeGetTimeDbl()))

                ''タイムアウト時間以降なら、残り待機時間0にする
                If lngRemainedTime < 0 Then
                    ' The remaining time is TimeOut minus the elapsed time. For example, with
                    ' TimeOut 3000 and 1200 ms gone, the wait is at most 1800 ms. Once the budget
                    ' is spent the wait becomes 0, which is a single immediate check.
                    lngRemainedTime = 0
                End If

                ''タイムアウト時間またはコネクト完了まで待つ
                objClient.BeginConnect(IPAdrs, IPPort, AddressOf CallBackConnect, objClient)

                ' True means the callback ran within the remaining time. False means the deadline
                ' passed while the connect was still pending.
                If evConnect.WaitOne(lngRemainedTime, False) Then
                    ''コネクト完了

                    ''例外なしならコネクト成功
                    If ConnEx Is Nothing Then

                        objNetStream = objClient.GetStream()
                        bRes = True
                        Exit Try
                    End If

                    ' The callback reported an error, such as a refused connection. After 1 ms the
                    ' loop starts a new attempt with whatever time is left.
                    Threading.Thread.Sleep(1)
                Else

                    ''タイムアウト時の処理
                    objClient.Close()
                    ' Closing the client abandons the pending attempt, and the function returns
                    ' False.
                    Exit Do

                End If

            Loop

        Catch ex As Exception

            ''タイムアウト時の残り時間   
            lngRemainedTime = TimeOut - CLng(fncSbtTime(dblStartTime, fnctimeGetTimeDbl()))

            ''残り時間があれば待機
            If lngRemainedTime > 0 Then
                ' After an unexpected exception the call still waits out the rest of the timeout
                ' before returning False, so a failed open takes about TimeOut in total.
                Threading.Thread.Sleep(lngRemainedTime)
            End If

        End Try

        Return bRes

    End Function

    ''' <summary>
    ''' Runs on a thread-pool thread when BeginConnect completes. AsyncState is the TcpClient that
    ''' PortOpen passed, so objClient is set to that same object again. EndConnect rethrows any
    ''' connection error, and the error is kept in ConnEx for PortOpen to check.
    ''' </summary>
    Public Sub CallBackConnect(ByVal ar As IAsyncResult)

        Try
            objClient = CType(ar.AsyncState, TcpClient)

            ''クライアントオブジェクトがあるならコネクトオブジェクト終了処理
            If objClient.Client IsNot Nothing Then
                objClient.EndConnect(ar)
            End If

        Catch ex As Exception

            ConnEx = ex
            Exit Sub

        Finally

            ' Finally also runs after the Exit Sub in Catch, so the event is set and PortOpen's
            ' wait is released on success and on failure.
            evConnect.Set()

        End Try

    End Sub
#End Region

#Region "ポートを閉じる"
    Public Sub PortClose()

        ' A client that is not already closed is closed. The stream is closed before the client.
        If objClient.Client IsNot Nothing Then

            ''ネットストリームを考えている可能性アリ
            If objNetStream IsNot Nothing Then
                objNetStream.Close()
            End If

            objClient.Close()
        End If

    End Sub
#End Region

#Region "コマンド送受信(送信して返答を受けとる)"
    ''------------------------------------------------------------------------------------------------
    ''関数名　Cmnd
    ''機能  コマンドを送信し返答を受け取る
    '' 　　　　　Ｉ／Ｏ　　変数　　　　説明　
    '' 　　　　　【 I 】　String　SendBuff：送るデータ
    '' 　　　　　【 O 】　String　ResBuff：受け取ったデータ
    ''          【 I 】　Long　TimeOut：タイムアウト時間
    ''戻り値：　Boolean  受け取り成功の場合TRUE
    ''------------------------------------------------------------------------------------------------
    Public Function Cmnd(ByVal SendBuff As String, ByRef ResBuff As String, Optional ByVal TimeOut As Long = C_DEF_CONNECT_TIMEOUT) As Boolean

        ' AndAlso means nothing is sent unless the client is connected, and no reply is read
        ' unless the send succeeded. The reply is awaited with the same TimeOut.
        Dim bRes As Boolean = False

        ''接続中なら   (コマンド送信する　＆&　返答を受け取る)
        If objClient.Connected AndAlso SendData(SendBuff) Then
            bRes = RcvData(ResBuff, TimeOut)
        End If

        Return bRes

    End Function
#End Region

#Region "コマンド送信"
    ''------------------------------------------------------------------------------------------------
    ''関数名　SendData
    ''機能　　コマンドを送信する
    ''               　Ｉ／Ｏ　　変数　　　　説明　
    ''                  【 I 】　String　SendBuff：送るデータ
    '' 戻り値：　Boolean  送信成功の場合TRUE
    ''------------------------------------------------------------------------------------------------
    Public Function SendData(ByVal SendBuff As String) As Boolean

        Dim Buff(C_DEF_RCVDATA_SIZE - 1) As Byte
        Dim bRes As Boolean

        ''戻り値初期化
        bRes = False

        ''データがあるなら読み出し
        If objNetStream.DataAvailable Then
            ' Bytes already waiting, such as a late reply to an earlier command, are read and
            ' dropped so that RcvData starts from this command's reply. Only one read of up to
            ' 1024 bytes is made. This read is outside the Try, so a stream error here reaches the
            ' caller as an exception.
            objNetStream.Read(Buff, 0, Buff.Length)
        End If

        ' Any error while encoding or writing is swallowed and reported only as False.
        Try
            ''データ送信
            Dim send As Byte() = System.Text.Encoding.Default.GetBytes(SendBuff)
            ' The text is encoded with Encoding.Default, the same encoding RcvData uses to decode.
            ' No terminator is added, so SendBuff must already contain whatever end text the peer
            ' expects.
            objNetStream.Write(send, 0, send.Length)

            ' A fixed 30 ms pause follows every write before success is reported.
            Threading.Thread.Sleep(30)

            bRes = True

        Catch ex As Exception

        End Try

        Return bRes

    End Function
#End Region

#Region "コマンド受信"
    ''------------------------------------------------------------------------------------------------
    '' 関数名　：　RcvData
    '' 機能　　：　受信処理　*416
    '' 　　　　　Ｉ／Ｏ　　変数　　　　説明　
    '' 　　　　　【 O 】　String  ResBuff：受け取ったデータ
    ''          【 I 】　Long  TimeOut：タイムアウト時間
    '' 戻り値：　Boolean   受信成功の場合TRUE
    ''------------------------------------------------------------------------------------------------
    Public Function RcvData(ByRef ResBuff As String, Optional ByVal TimeOut As Long = C_DEF_CONNECT_TIMEOUT) As Boolean

        ' An upper bound of C_DEF_RCVDATA_SIZE gives a buffer of 1025 bytes.
        Dim Buff(C_DEF_RCVDATA_SIZE) As Byte
        Dim bRes As Boolean
        Dim StartLen As Long
        Dim EndLen As Long
        Dim lngReadLen As Integer
        Dim dblNowTime As Double
        Dim dblStartTime As Double
        Dim bStart As Boolean
        Dim sRcvBuff As String

        ''戻り値初期化
        bRes = False

        ''スタートかエンドがあれば
        With objNetStream
            ' The text gathered here is local, so anything that arrives after the terminator goes
            ' into ResBuff and is not carried over to the next call.
            sRcvBuff = ""
            dblStartTime = fnctimeGetTimeDbl()
            ' The loop polls continuously without sleeping until a framed reply appears or the
            ' timeout passes.
            Do
                ''データ受信
                If .DataAvailable Then
                    ' Read returns the number of bytes actually received, which can be fewer than
                    ' the buffer holds, and only that many are decoded.
                    lngReadLen = .Read(Buff, 0, Buff.Length)
                    sRcvBuff = sRcvBuff & System.Text.Encoding.Default.GetString(Buff, 0, lngReadLen)
                End If

                ''開始文字がある
                StartLen = InStr(sRcvBuff, StartChar)
                If StartLen <> 0 Then
                    bStart = True
                    ' Everything before the start text is dropped. After trimming, the start text
                    ' sits at position 1, so later passes leave the string unchanged. bStart stays
                    ' True for the rest of the call.
                    sRcvBuff = Right(sRcvBuff, Len(sRcvBuff) - (StartLen - 1))
                End If

                ''スタート文字があり、終端文字が発生した
                If bStart Then
                    EndLen = InStr(sRcvBuff, EndChar)
                    If EndLen <> 0 Then
                        ' ResBuff gets all the text from the start text onward, including the
                        ' terminator and any bytes after it. For example, with start text "[" and
                        ' received text "xx[OK" plus vbNewLine, ResBuff is "[OK" plus vbNewLine.
                        ResBuff = sRcvBuff
                        bRes = True
                        Exit Do
                    End If
                End If

                ''タイムアウト時間になった
                dblNowTime = fnctimeGetTimeDbl()
                ' Elapsed time is measured from entry with wrap-safe subtraction. On timeout
                ' ResBuff keeps its previous value and the result is False.
                If fncSbtTime(dblStartTime, dblNowTime) >= TimeOut Then
                    Exit Do
                End If
            Loop
        End With

        Return bRes

    End Function
#End Region

#Region "DBL変換処理"
    ''------------------------------------------------------------------------------------------------
    ''関数名　
    ''機能　getTimeの戻り値をDouble変換（オーバーフロー対策）　*417
    '' 戻り値：　Double
    ''------------------------------------------------------------------------------------------------
    Private Function fnctimeGetTimeDbl() As Double

        Dim lngTime As Long
        Dim dblTime As Double

        ' timeGetTime counts milliseconds as an unsigned 32-bit value, but the declaration reads
        ' it as Integer, so counts of 2^31 and above arrive negative.
        lngTime = timeGetTime()
        If lngTime < 0 Then
            dblTime = lngTime
            ' Adding 2^32 restores the unsigned count. For example, -1 becomes 4294967295.
            dblTime = dblTime + 4294967296.0#
        Else
            dblTime = lngTime
        End If
        Return dblTime

    End Function
#End Region

#Region "時間差取得"
    ''------------------------------------------------------------------------------------------------
    ''関数名　fncSbtTime
    ''機能　　2つの開始時刻(DBL)の差を返す　*413
    '' 戻り値：　double
    ''------------------------------------------------------------------------------------------------
    Private Function fncSbtTime(ByVal dblStartTime As Double, ByVal dblNowTime As Double) As Double

        ''ロールオーバー対策
        If (dblNowTime - dblStartTime) < 0 Then
            ' A negative difference means the counter wrapped past 2^32 between the two readings.
            ' For example, start 4294967000 and now 200 gives 200 + 4294967296 - 4294967000 = 496
            ' ms. The correction holds only for spans shorter than one wrap, about 49.7 days.
            dblNowTime = dblNowTime + 4294967296.0#
        End If
        fncSbtTime = dblNowTime - dblStartTime

    End Function
#End Region

End Class
