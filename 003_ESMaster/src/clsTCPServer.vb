' Background TCP server that passes each newline-terminated request to a handler object and writes
' back the bytes the handler returns. StartSever starts a worker thread and blocks until that
' thread has either started the TcpListener or failed, then returns whether it is listening. The
' worker serves one client at a time, collecting ASCII text until the terminator appears, then
' calls the handler's ChkCmnd late-bound and sends any reply through SendCmd. A handler or send
' failure drops that client and the next one is accepted. StopServer stops the listener and aborts
' the worker.
Option Explicit On
Imports System.Net.Sockets

Public Class clsTCPServer
    Const C_DEF_IP_PORT As Integer = 8023
    Const DEF_RCVDATA_SIZE As Long = &H100&  ''データバッファサイズ（256Byte)
    ''' <summary>
    ''' A request is complete once this text appears in the received data.
    ''' </summary>
    Const C_ENDCHAR As String = vbNewLine

    Private work As Threading.Thread
    Private objServer As TcpListener

    Private m_IPAdrs As String
    Private m_IPPort As Integer
    ''' <summary>
    ''' The handler is called late-bound. It must provide ChkCmnd taking the request text and a
    ''' ByRef Byte() reply and returning Boolean, and late binding requires Option Strict Off.
    ''' </summary>
    Private m_ComFormat As Object
    Private m_ServerOpen As Boolean = False
    ''' <summary>
    ''' This flag is the start-up handshake. StartSever sets it True, and DoWork sets m_ServerOpen
    ''' first and then clears the flag once the listener has started or failed.
    ''' </summary>
    Private m_WaitFlg As Boolean

    ''------------------------------------------------------------------------------------------------
    '' 関数名：　New
    '' 機能　：　コンストラクタ
    '' 　　　　　Ｉ／Ｏ　　変数　　　　説明　
    '' 　　　　　【 I 】　Object　comFormat：処理関数クラス
    ''           【 I 】　Integer  ipPort：ポート番号（デフォルトは8023）
    ''------------------------------------------------------------------------------------------------
    Public Sub New(ByVal comFormat As Object, Optional ByVal ipPort As Integer = C_DEF_IP_PORT)
        Me.IPPort = ipPort
        m_ComFormat = comFormat

    End Sub

    ''プロパティ
    ''------------------------------------------------------------------------------------------------
    '' 関数名：　ComFormat
    '' 機能　：　プロパティ
    '' 　　　　　Ｉ／Ｏ　　　変数　　　　説明　
    '' 　　　　　【 I 】　　Object　　comFormat：処理関数クラス
    ''------------------------------------------------------------------------------------------------
    Public WriteOnly Property ComFormat() As Object
        Set(ByVal Value As Object)
            m_ComFormat = Value
        End Set
    End Property

    ''------------------------------------------------------------------------------------------------
    '' 関数名：　IPPort
    '' 機能　：　プロパティ
    '' 　　　　　Ｉ／Ｏ　　　変数　　　　説明　
    '' 　　　　　【 I 】　　Integer　　ipPort：IPポート番号
    ''------------------------------------------------------------------------------------------------
    Public Property IPPort() As Integer
        Get
            Return m_IPPort
        End Get
        Set(ByVal Value As Integer)
            m_IPPort = Value
        End Set
    End Property

    ''------------------------------------------------------------------------------------------------
    '' 関数名：　StartSever
    '' 機能　：　サーバーを開始する
    '' 　　　　　Ｉ／Ｏ　　変数　　　　説明　
    '' 　　　　　なし
    ''------------------------------------------------------------------------------------------------
    '' 戻り値：　Boolean
    ''------------------------------------------------------------------------------------------------
    Public Function StartSever() As Boolean

        work = New Threading.Thread(AddressOf DoWork)
        work.IsBackground = True
        work.Priority = Threading.ThreadPriority.Normal

        ' The flag is raised before Start so the worker cannot clear it before the wait loop
        ' begins.
        m_WaitFlg = True
        work.Start()

        ''スレッド内でtcpListenerが生成されるのを待つ
        Do
            ' The loop polls every 1 ms with no timeout, so StartSever returns only after DoWork
            ' reports.
            Threading.Thread.Sleep(1)

            If Not m_WaitFlg Then                ''サーバーを開き切るか、開けない時点でFalseになる
                Exit Do
            End If

        Loop

        Return m_ServerOpen

    End Function

    ''------------------------------------------------------------------------------------------------
    '' 関数名：　StopServer
    '' 機能　：　サーバーを停止する
    '' 　　　　　Ｉ／Ｏ　　変数　　　　説明　
    '' 　　　　　なし
    ''------------------------------------------------------------------------------------------------
    Public Sub StopServer()
        If objServer IsNot Nothing Then
            objServer.Stop()            ''リスナーを閉じる
        End If

        ' Stopping the listener first makes a blocked AcceptTcpClient throw, which the outer Catch
        ' ends quietly. Abort then ends the worker even if it is blocked reading from a client.
        work.Abort()                    ''スレッドを閉じる

    End Sub


    ''------------------------------------------------------------------------------------------------
    '' 関数名：　DoWork
    '' 機能　：　
    '' 　　　　　Ｉ／Ｏ　　　変数　　　　説明　
    '' 　　　　　【 I 】　　Stream　stream：接続中のストリームを格納
    ''           【 I 】　　byte()  sendBuff：送るデータ
    ''------------------------------------------------------------------------------------------------
    Private Sub DoWork()

        Dim sendBuff() As Byte
        Dim resBuff As String
        Dim bufStr As String = ""
        resBuff = ""

        Try
            ''待ち受けスタート
            objServer = New TcpListener(Net.IPAddress.Any, m_IPPort)
            objServer.Start()
            m_ServerOpen = True
            m_WaitFlg = False
        Catch ex As Exception
            m_ServerOpen = False
            m_WaitFlg = False
            Exit Sub
        End Try


        Try
            ''クライアントからのアクセスを待つ
            Do
                ' Clients are served one at a time. The next AcceptTcpClient runs only after the
                ' current client disconnects or fails, so other clients wait in the listener's
                ' queue.
                Threading.Thread.Sleep(1)

                ''クライアントのアクセス受付待ち
                Dim objClient As TcpClient = objServer.AcceptTcpClient()
                ''クライアントとの通信を行うストリームを取得
                Dim ns As NetworkStream = objClient.GetStream()
                ' Any partial text from the previous client is discarded.
                bufStr = ""                                 ''受信データ初期化


                ''送受信
                Try
                    Do
                        Threading.Thread.Sleep(1)

                        ''データを受信する
                        Dim rcvBuff(&HFF) As Byte

                        ' Read blocks until at least one byte arrives or the peer closes. A result
                        ' of 0 means the client closed the connection, which ends this client's
                        ' loop.
                        Dim bytes As Integer = ns.Read(rcvBuff, 0, rcvBuff.Length)

                        If bytes > 0 Then
                            ' Bytes are decoded as ASCII, so any byte above 127 becomes "?".
                            bufStr = bufStr & System.Text.Encoding.ASCII.GetString(rcvBuff, 0, bytes)

                            ' InStr returns a position and counts as True when it is non-zero. The
                            ' whole accumulated text, including the terminator and anything
                            ' received after it in the same read, becomes one request.
                            If InStr(bufStr, C_ENDCHAR) Then

                                resBuff = bufStr
                                bufStr = ""                         ''受信データ初期化
                                ' Erase sets sendBuff to Nothing, so if ChkCmnd leaves it unset,
                                ' no reply is sent.
                                Erase sendBuff

                                ''送受信
                                If m_ComFormat.ChkCmnd(resBuff, sendBuff) = False Then
                                    ' A False from ChkCmnd, or a failed send below, throws to drop
                                    ' this client. The Finally closes the client and the outer
                                    ' loop accepts the next one.
                                    Throw New Exception
                                End If

                                If sendBuff IsNot Nothing AndAlso Not SendCmd(ns, sendBuff) Then
                                    Throw New Exception
                                End If

                            End If

                        ElseIf bytes = 0 Then
                            Exit Do
                        End If

                    Loop

                Catch ex1 As Exception

                Finally
                    objClient.Close()
                End Try
            Loop

        Catch ex As Exception

        End Try

    End Sub

    ''------------------------------------------------------------------------------------------------
    '' 関数名：　SendCmd
    '' 機能　：　コマンドを送る
    '' 　　　　　Ｉ／Ｏ　　　変数　　　　説明　
    '' 　　　　　【 I 】　　Stream　stream：接続中のストリームを格納
    ''           【 I 】　　byte()  sendBuff：送るデータ
    '' 戻り値：　Boolean
    ''------------------------------------------------------------------------------------------------
    Private Function SendCmd(ByVal stream As NetworkStream, ByVal SendBuff() As Byte) As Boolean

        ' This 256-byte buffer is thrown away. Bytes already waiting are read once and dropped
        ' before the reply is written.
        Dim Buff(&HFF) As Byte       ''256バイト
        Dim bRes As Boolean

        ''戻り値初期化
        bRes = False

        Try
            ''データがあるなら読み出し
            If stream.DataAvailable Then
                stream.Read(Buff, 0, Buff.Length)
            End If

            ''データ送信
            stream.Write(SendBuff, 0, SendBuff.Length)
            Threading.Thread.Sleep(1)

            bRes = True

        Catch ex As Exception
            ' The error is written to the debug output and the server thread continues.
            System.Diagnostics.Debug.WriteLine(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return bRes  ''戻り値

    End Function


End Class
