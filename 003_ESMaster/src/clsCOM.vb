''=====================================================================
'' 目  的  : ESMasterメイン以降
''=====================================================================
Imports System.Text


''' <summary>
''' Wraps one System.IO.Ports.SerialPort to exchange framed command strings with a serial device.
''' The constructor and properties only store port settings. fncPortOpen checks that the configured
''' name is among the machine's ports, copies the settings onto the port and opens it within a time
''' limit. fncCompoway then sends one string through fncSendData and polls fncRecvData for a reply
''' framed by the start and end characters, repeating up to the retry count. Both timeouts measure
''' elapsed milliseconds with timeGetTime, through fnctimeGetTimeDbl and fncSbtTime, which correct
''' for the 32-bit counter wrapping.
''' </summary>
Public Class clsCOM

#Region "定数定義"

    ''' <summary>
    ''' 受信データバッファサイズ
    ''' </summary>
    Private Const C_DEF_RCVDATA_SIZE As Long = 1024

    ''' <summary>
    ''' 接続先取得
    ''' </summary>
    Private Const C_DEF_COM As String = "COM1"
    '''' <summary>
    '''' ボーレート
    '''' </summary>
    Private Const C_DEF_BAUDRATE = EN_BAUDRATE.EN_BAUDRATE_9600
    '''' <summary>
    '''' データビット
    '''' </summary>
    Private Const C_DEF_DATABIT = EN_DATABIT.EN_DATABIT_7
    '''' <summary>
    '''' パリティービット
    '''' </summary>
    Private Const C_DEF_PARITY = EN_PARITY.EN_PARITY_ODD
    '''' <summary>
    '''' ストップビット
    '''' </summary>
    Private Const C_DEF_STOPBIT = EN_STOPBIT.EN_STOPBIT_TWO
    '''' <summary>
    '''' フロー制御
    '''' </summary>
    Private Const C_DEF_FLOW = 0
    '''' <summary>
    '''' リトライ
    '''' </summary>
    Private Const C_DEF_RETRY As Integer = 0

    ''' <summary>
    ''' 受信用
    ''' </summary>
    Private Const C_DEF_RECVING_TIMEOUT As Long = 3000
    ''' <summary>
    ''' 接続用
    ''' </summary>
    Private Const C_DEF_CONNECT_TIMEOUT As Long = 3000

    ''' <summary>
    ''' コマンド電文用(デフォルトスタートビット)
    ''' </summary>
    Private Const C_DEF_STARTCHAR As Char = ChrW(2)
    ''' <summary>
    ''' コマンド電文用(デフォルトエンドビット)
    ''' </summary>
    Private Const C_DEF_ENDCHAR As Char = ChrW(3)

#End Region

#Region "変数定義"

    ''' <summary>
    ''' COMオブジェクト制御
    ''' </summary>
    Private objSerial As New IO.Ports.SerialPort

    ''' <summary>
    ''' 接続先
    ''' </summary>
    Private m_COM As String

    ''' <summary>
    ''' ボーレート
    ''' </summary>
    Private m_Baudrate As EN_BAUDRATE
    ''' <summary>
    ''' データビット
    ''' </summary>
    Private m_DataBit As EN_DATABIT
    ''' <summary>
    ''' パリティービット
    ''' </summary>
    Private m_Parity As EN_PARITY
    ''' <summary>
    ''' ストップビット
    ''' </summary>
    Private m_StopBit As EN_STOPBIT
    ''' <summary>
    ''' フロー制御
    ''' </summary>
    Private m_Flow As EN_FLOW
    ''' <summary>
    ''' リトライ
    ''' </summary>
    Private m_Retry As Integer
    ''' <summary>
    ''' タイムアウト
    ''' </summary>
    Private m_TimeOut As Long

    ''' <summary>
    ''' コマンド電文用(スタートビット)
    ''' </summary>
    Private m_StartChar As Char
    ''' <summary>
    ''' コマンド電文用(エンドビット)
    ''' </summary>
    Private m_EndChar As Char

    Private m_BCC As Integer

#End Region

#Region "Win32 API ラッパー"

    ''' <summary>
    ''' ミリ秒単位の時刻取得
    ''' </summary>
    ''' <returns>時刻(4バイト) Windowsシステム起動からのミリ秒</returns>
    ''' <remarks>
    ''' timeGetTimeは約49日でキャリーバック。
    ''' Windowsシステム起動から49日程度の稼動を想定しない場合に使用可能。
    ''' (ReleaseMode時のコンパイラ最適化でコードが消失する現象がある場合には、
    '''  SyScheduler.hのコードの使用を検討する)
    ''' </remarks>
    Private Declare Function timeGetTime Lib "winmm.dll" () As Integer

#End Region

    ''' <summary>
    ''' ボーレート
    ''' </summary>
    Enum EN_BAUDRATE
        ''' <summary>
        ''' Each value is the bit rate itself, because fncPortOpen assigns it straight to
        ''' SerialPort.BaudRate; a new member must keep its value equal to its rate.
        ''' </summary>
        EN_BAUDRATE_110 = 110
        EN_BAUDRATE_300 = 300
        EN_BAUDRATE_1200 = 1200
        EN_BAUDRATE_2400 = 2400
        EN_BAUDRATE_4800 = 4800
        EN_BAUDRATE_9600 = 9600
        EN_BAUDRATE_19200 = 19200
        EN_BAUDRATE_38400 = 38400
        EN_BAUDRATE_57600 = 57600
        EN_BAUDRATE_115200 = 115200
        EN_BAUDRATE_230400 = 230400
        EN_BAUDRATE_460800 = 460800
        EN_BAUDRATE_921600 = 921600
    End Enum

    ''' <summary>
    ''' データビット
    ''' </summary>
    Enum EN_DATABIT
        ''' <summary>
        ''' The numeric value is the data-bit count that fncPortOpen assigns directly to
        ''' SerialPort.DataBits.
        ''' </summary>
        EN_DATABIT_5 = 5
        EN_DATABIT_6 = 6
        EN_DATABIT_7 = 7
        EN_DATABIT_8 = 8
    End Enum

    ''' <summary>
    ''' パリティー
    ''' </summary>
    Enum EN_PARITY
        ''' <summary>
        ''' The values 0 to 4 line up with System.IO.Ports.Parity (None, Odd, Even, Mark, Space),
        ''' which lets fncPortOpen assign the field to SerialPort.Parity without translation.
        ''' </summary>
        EN_PARITY_NON = 0
        EN_PARITY_ODD = 1
        EN_PARITY_EVEN = 2
        EN_PARITY_MARK = 3
        EN_PARITY_SPACE = 4
    End Enum

    ''' <summary>
    ''' ストップビット
    ''' </summary>
    Enum EN_STOPBIT
        ''' <summary>
        ''' The values 0 to 3 line up with System.IO.Ports.StopBits (None, One, Two, OnePointFive),
        ''' so the field is assigned to SerialPort.StopBits as is.
        ''' </summary>
        EN_STOPBIT_NONE = 0
        EN_STOPBIT_ONE = 1
        EN_STOPBIT_TWO = 2
        EN_STOPBIT_ONEPOINTFIVE = 3
    End Enum

    ''' <summary>
    ''' フロー制御
    ''' </summary>
    Enum EN_FLOW
        ''' <summary>
        ''' The values 0 to 3 line up with System.IO.Ports.Handshake, which fncPortOpen relies on
        ''' when it assigns m_Flow to SerialPort.Handshake.
        ''' </summary>
        EN_FLOW_NONE = 0
        EN_FLOW_XOnXOff = 1
        EN_FLOW_REQUEST_TO_SEND = 2
        EN_FLOW_REQUEST_TO_SEND_XOnXOff = 3
    End Enum

    ''' <summary>
    ''' オーバーロードコンストラクタ
    ''' </summary>
    ''' <param name="orgCom">接続先</param>
    ''' <param name="orgBaudrate">ボーレート</param>
    ''' <param name="orgDataBit">データビット</param>
    ''' <param name="orgParity">パリティービット</param>
    ''' <param name="orgStopBit">ストップビット</param>
    ''' <param name="orgFlow">フロー制御</param>
    ''' <param name="orgRetry">リトライ回数</param>
    Public Sub New(Optional ByVal orgCom As String = C_DEF_COM, _
                   Optional ByVal orgBaudrate As EN_BAUDRATE = C_DEF_BAUDRATE, _
                   Optional ByVal orgDataBit As EN_DATABIT = C_DEF_DATABIT, _
                   Optional ByVal orgParity As EN_PARITY = C_DEF_PARITY, _
                   Optional ByVal orgStopBit As EN_STOPBIT = C_DEF_STOPBIT, _
                   Optional ByVal orgFlow As EN_STOPBIT = C_DEF_FLOW, _
                   Optional ByVal orgRetry As Integer = C_DEF_RETRY, _
                   Optional ByVal orgTimeOut As Integer = C_DEF_RECVING_TIMEOUT, _
                   Optional ByVal startChar As Char = C_DEF_STARTCHAR, _
                   Optional ByVal endChar As Char = C_DEF_ENDCHAR)


        ' Settings are only stored here; the SerialPort object is not configured until fncPortOpen
        ' copies them, so a change made after opening needs another fncPortOpen call.
        m_COM = orgCom
        m_Baudrate = orgBaudrate          '9600
        m_DataBit = orgDataBit             '7bit
        m_Parity = orgParity             '奇数パリティー
        m_StopBit = orgStopBit             '2ビット
        m_Flow = orgFlow           'フロー制御
        m_Retry = orgRetry                 'リトライ０
        m_TimeOut = orgTimeOut
        m_StartChar = startChar
        m_EndChar = endChar
    End Sub

#Region "プロパティー"

    ''' <summary>
    ''' The new name takes effect only on the next fncPortOpen, which also checks that the name
    ''' appears among the machine's ports.
    ''' </summary>
    Public Property prpCOM() As String
        Get
            Return m_COM
        End Get
        Set(ByVal value As String)
            m_COM = value
        End Set
    End Property

    ''' <summary>
    ''' ボーレート
    ''' </summary>
    Public Property prpBaudrate() As EN_BAUDRATE
        Get
            Return m_Baudrate
        End Get
        Set(ByVal value As EN_BAUDRATE)
            m_Baudrate = value
        End Set
    End Property

    ''' <summary>
    ''' データビット
    ''' </summary>
    Public Property prpDataBit() As EN_DATABIT
        Get
            Return m_DataBit
        End Get
        Set(ByVal value As EN_DATABIT)
            m_DataBit = value
        End Set
    End Property

    ''' <summary>
    ''' パリティー
    ''' </summary>
    Public Property prpParity() As EN_PARITY
        Get
            Return m_Parity
        End Get
        Set(ByVal value As EN_PARITY)
            m_Parity = value
        End Set
    End Property

    ''' <summary>
    ''' ストップビット
    ''' </summary>
    Public Property prpStopBit() As EN_STOPBIT
        Get
            Return m_StopBit
        End Get
        Set(ByVal value As EN_STOPBIT)
            m_StopBit = value
        End Set
    End Property

    ''' <summary>
    ''' フロー制御
    ''' </summary>
    Public Property prpFlow() As EN_FLOW
        Get
            Return m_Flow
        End Get
        Set(ByVal value As EN_FLOW)
            m_Flow = value
        End Set
    End Property

    ''' <summary>
    ''' リトライ
    ''' </summary>
    Public Property prpRetry() As Integer
        Get
            Return m_Retry
        End Get
        Set(ByVal value As Integer)
            m_Retry = value
        End Set
    End Property

    ''' <summary>
    ''' タイムアウト
    ''' </summary>
    Public Property prpTimeOut() As Long
        Get
            Return m_TimeOut
        End Get
        Set(ByVal value As Long)
            m_TimeOut = value
        End Set
    End Property

    ''' <summary>
    ''' スタート
    ''' </summary>
    Public Property prpStartChar() As Char
        Get
            Return m_StartChar
        End Get
        Set(ByVal value As Char)
            m_StartChar = value
        End Set
    End Property

    ''' <summary>
    ''' エンド
    ''' </summary>
    Public Property prpEndChar() As Char
        Get
            Return m_EndChar
        End Get
        Set(ByVal value As Char)
            m_EndChar = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' COM取得
    ''' </summary>
    ''' <param name="orgCOM">取得COMリスト(配列。参照渡し)</param>
    ''' <returns>True:取得成功、False:取得失敗</returns>
    Public Function fncGetCOM(ByRef orgCOM() As String) As Boolean
        '関数名 : fncGetCOM
        '処理 : COMを取得
        fncGetCOM = False

        'COMの取得
        Try
            ' GetPortNames lists the serial port names currently present; on an exception the
            ' method returns False and leaves orgCOM as it was.
            orgCOM = IO.Ports.SerialPort.GetPortNames()
            fncGetCOM = True

        Catch ex As Exception
            'Config_COMの設定が不正です
            Exit Try
        End Try

        Return fncGetCOM

    End Function

    ''' <summary>
    ''' ポート内にあるかのチェック後オープン
    ''' </summary>
    ''' <param name="orgTimeOut">タイムアウト</param>
    Public Function fncPortOpen(Optional ByVal orgTimeOut As Long = C_DEF_RECVING_TIMEOUT) As Boolean
        '関数名 : fncPortOpen
        '処理 : Portを開く
        fncPortOpen = False      '戻り値
        ' fncPortOpen succeeds only if m_COM exactly matches one of the enumerated port names, so
        ' the comparison is case and spelling sensitive.
        Dim blnPortIn As Boolean = False        'ポートにあったかどうか
        Dim lngRT As Long           'リアルタイム
        Dim i As Integer            'iterator
        Dim dblStdtime As Double    '基準時間
        Dim lngAllTime As Long      '総時間
        Dim lngNowTime As Long      '現在時間

        Try
            Dim strCOM() As String = Nothing
            fncGetCOM(strCOM)
            ' If fncGetCOM failed, strCOM is still Nothing, and GetLowerBound throws into the
            ' Catch below, so the method returns False.
            For i = strCOM.GetLowerBound(0) To strCOM.GetUpperBound(0)
                If strCOM(i) = m_COM Then
                    blnPortIn = True
                    Exit For
                End If
            Next

            'COMポートにあれば
            If blnPortIn Then
                'パラメータセット
                With objSerial
                    ' These settings are applied before fncPortClose and Open, so each new open
                    ' uses the current field values.
                    .PortName = m_COM
                    .BaudRate = m_Baudrate
                    .DataBits = m_DataBit
                    .Parity = m_Parity
                    .StopBits = m_StopBit
                    .Handshake = m_Flow
                End With

                '1:ポートの開放
                If fncPortClose() Then
                    ' Closing first means a port that is already open gets reopened with the
                    ' settings just assigned; if closing fails, nothing is opened.
                    dblStdtime = fnctimeGetTimeDbl()

                    '2:実行
                    While True
                        '共通処理
                        lngAllTime = fncSbtTime(dblStdtime, fnctimeGetTimeDbl())
                        ' The remaining budget is orgTimeOut minus elapsed milliseconds, and the
                        ' loop keeps trying while it is zero or more. For example, with 3000 and
                        ' 1200 ms gone, 1800 remain.
                        lngNowTime = orgTimeOut - lngAllTime
                        If lngNowTime >= 0 Then
                            ' An exception from Open is not retried inside the loop; it leaves
                            ' through the Catch, and the method returns False.
                            If (Not objSerial Is Nothing) AndAlso Not objSerial.IsOpen Then
                                objSerial.Open()
                            End If


                            ' Success is judged by IsOpen after the attempt rather than by Open
                            ' returning, and the loop ends at the first attempt that leaves the
                            ' port open.
                            If objSerial.IsOpen Then
                                fncPortOpen = True

                                '正常終了
                                Exit While
                            End If
                        Else
                            'タイムアウト

                            Exit While
                        End If
                    End While
                Else
                    'ポートの開放に失敗しました。
                End If
            Else
                'COMポートにありません。
            End If

        Catch ex As Exception
            '接続に失敗しました。
        End Try

        Return fncPortOpen

    End Function

    ''' <summary>
    ''' Port close
    ''' </summary>
    ''' <returns>True:正常終了  False:異常終了</returns>
    Public Function fncPortClose() As Boolean
        '　関数名：　fncPortClose()
        '　処理：　Portをclose
        fncPortClose = False

        Try
            ' True is returned both when the port was already closed and when Close succeeded, so
            ' callers can treat True as "the port is not open now".
            If Not objSerial Is Nothing Then
                If objSerial.IsOpen Then
                    objSerial.Close()
                End If
            End If
            fncPortClose = True
        Catch ex As Exception
            Exit Try
        End Try

        Return fncPortClose

    End Function

    ''' <summary>
    ''' コンポウエイ通信
    ''' </summary>
    ''' <remarks>
    ''' 待機・・・　エンドビット 受信後
    ''' </remarks>
    Public Function fncCompoway(ByVal orgSend As String, ByRef orgRecv As String, Optional ByVal TimeOut As Long = C_DEF_RECVING_TIMEOUT) As Boolean
        '関数名：　fncCompoway()
        '処理：　送信と応答受信
        fncCompoway = False
        ' The loop runs m_Retry + 1 times (0 To m_Retry), so the default retry of 0 gives exactly
        ' one send and receive attempt.
        Dim i As Integer

        ' fncPortOpen must have succeeded first; on a closed port nothing is sent and False is
        ' returned.
        Try

            'ポートが開いていない場合
            If Not objSerial.IsOpen Then
                Exit Try
            End If

            'リトライ
            For i = 0 To m_Retry

                ' A failed send or a reply that does not arrive in time both move on to the next
                ' attempt, and the whole string is sent again.
                If Not fncSendData(orgSend) Then
                    Continue For
                End If

                If Not fncRecvData(orgRecv, TimeOut) Then
                    Continue For
                End If

                fncCompoway = True
                Exit For

            Next

        Catch ex As Exception
            '通信エラー
            Exit Try

        End Try

        Return fncCompoway

    End Function

    ''' <summary>
    ''' データ送信
    ''' </summary>
    ''' <param name="orgSend">送信データ</param>
    Private Function fncSendData(ByVal orgSend As String) As Boolean
        '関数名 : fncSendData
        '処理 : データ送信
        fncSendData = False

        '念のため入力バッファを消しておく(OS2_MS17特殊ページ対策)
        objSerial.DiscardInBuffer()

        '送信
        Try
            ' Write(String) encodes with the port's Encoding property, while fncRecvData decodes
            ' with Encoding.Default, so the two directions may use different encodings.
            objSerial.Write(orgSend)
            fncSendData = True
        Catch ex As Exception
            Exit Try
        End Try

        Return fncSendData

    End Function

    ''' <summary>
    ''' 受信
    ''' </summary>
    ''' <param name="orgRecv">受信データ</param>
    ''' <param name="orgTimeOut">タイムアウト(msec)</param>
    ''' <returns>True:受信成功、False:受信失敗</returns>
    Private Function fncRecvData(ByRef orgRecv As String, Optional ByVal orgTimeOut As Long = C_DEF_RECVING_TIMEOUT) As Boolean
        '関数名 : fncRecvData
        '処理 : シーケンサーからの受信
        Dim Rcv(C_DEF_RCVDATA_SIZE) As Byte
        ' InStr gives 1-based positions and returns 0 when the character is absent; lngstart and
        ' lngend rely on that.
        Dim lngstart As Long
        Dim lngend As Long
        Dim dblStdtime As Double    '基準時間
        Dim dblNowTime As Double    '現在時間
        Dim lenRecv As Integer
        Dim strbuf As String = ""
        ' blnStart stays True once a start character has been seen, so later polls only look for
        ' the end character.
        Dim blnStart As Boolean = False

        fncRecvData = False

        With objSerial
            'タイマーセット
            dblStdtime = fnctimeGetTimeDbl()
            While True
                '応答時間 30ms
                System.Threading.Thread.Sleep(30)
                ' BytesToRead is an Integer used as a condition, so any nonzero count counts as
                ' True and a read happens.
                If .BytesToRead Then
                    '受信
                    lenRecv = objSerial.Read(Rcv, 0, Rcv.Length)
                    ' Only the first lenRecv bytes of the buffer are decoded and appended.
                    strbuf &= System.Text.Encoding.Default.GetString(Rcv, 0, lenRecv)

                End If

                '開始確認(スタートビットより前に来るものは無視する)
                lngstart = InStr(strbuf, m_StartChar)
                If lngstart Then
                    blnStart = True
                    ' Everything before the start character is dropped. For example, "xy" followed
                    ' by the start char and "01" has lngstart = 3, length 5, so Right keeps 5 - 2
                    ' = 3 characters. On later polls the start char is at position 1, so nothing
                    ' more is cut.
                    strbuf = Right(strbuf, CInt(Len(strbuf) - (lngstart - 1)))

                End If

                '開始されているなら
                '終了確認
                If blnStart Then

                    lngend = InStr(strbuf, m_EndChar)
                    '終わっているかエンドビットの後にデータが残されていないか
                    '正常終了
                    If lngend Then
                        ' A reply is complete only when exactly one character follows the end
                        ' character. For example, a buffer of start, '0', '1', end, 'B' has length
                        ' 5 and lngend 4, and 4 + 1 = 5. If that last character has not arrived
                        ' yet, polling continues.
                        If lngend + 1 = Len(strbuf) Then
                            ' orgRecv receives the frame from the start character through the
                            ' trailing character. On a timeout it is left unchanged and the method
                            ' returns False.
                            orgRecv = strbuf
                            fncRecvData = True
                            Exit While
                        End If

                    End If


                End If

                'タイムアウトチェック
                dblNowTime = fnctimeGetTimeDbl()
                ' The timeout is checked after every poll, so with the 30 ms sleep a 3000 ms limit
                ' allows about 100 polls before giving up.
                If fncSbtTime(dblStdtime, dblNowTime) >= orgTimeOut Then
                    'タイムアウト

                    Exit While
                End If
            End While

        End With

        Return fncRecvData

    End Function

    ''' <summary>
    ''' msec単位の時刻取得
    ''' </summary>
    Private Function fnctimeGetTimeDbl() As Double
        '処理：　ミリ秒単位の時刻取得
        Dim lngTime As Long

        ' timeGetTime is declared as a signed Integer, so counts above 2,147,483,647 milliseconds
        ' arrive negative.
        lngTime = timeGetTime()
        ' A negative value is moved back into the unsigned range 0 to 2^32 - 1 by adding 2^32. For
        ' example, -1 becomes 4294967295.
        If lngTime < 0 Then
            'OVER
            fnctimeGetTimeDbl = lngTime
            fnctimeGetTimeDbl = fnctimeGetTimeDbl + (2 ^ 32)
        Else
            fnctimeGetTimeDbl = lngTime
        End If

        Return fnctimeGetTimeDbl

    End Function

    ''' <summary>
    ''' 経過時間計算
    ''' </summary>
    ''' <param name="dblSttTime">開始時間</param>
    ''' <param name="dblNowTime">終了時間</param>
    Private Function fncSbtTime(ByVal dblSttTime As Double, ByVal dblNowTime As Double) As Double
        '処理：　差分を返す

        If (dblNowTime - dblSttTime) < 0 Then
            ' If the counter wrapped between the two readings, the later one is smaller, and
            ' adding 2^32 restores the true gap. For example, a start of 4294967000 and now = 200
            ' give 200 + 4294967296 - 4294967000 = 496 ms.
            dblNowTime = dblNowTime + (2 ^ 32)
        End If
        '差分(戻り値)
        fncSbtTime = CDbl(dblNowTime) - CDbl(dblSttTime)

        Return fncSbtTime

    End Function

End Class
