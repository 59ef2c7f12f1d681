''' <summary>
''' Answers text commands from a remote client by reading and driving one shared clsMeasure instance
''' and encoding each reply as a byte array. ChkCmnd removes CR/LF, splits the line on spaces and
''' dispatches on the first token to one private handler per command. Each handler checks its exact
''' token count, queries or changes m_Measure, and writes the reply into the caller's ByRef buffer.
''' Text replies echo the command with "?" turned into a space and end in CR/LF, while the
''' measurement-output commands start with "#6" and a six-digit byte count, which :MEAS:OUTP:ACK?
''' follows with packed binary samples.
''' </summary>
Public Class clsWIPCom
#Region "コマンド定義"
    ''' <summary>
    ''' ChkCmnd compares each of these strings against the first space-separated token of the
    ''' received line, so the query forms must include their trailing "?" to be recognised.
    ''' </summary>
    Private Const C_WIP_CMD_IDN As String = "*IDN?"
    Private Const C_WIP_CMD_INFOCH As String = ":INFO:CH?"
    Private Const C_WIP_CMD_CHINFO As String = ":CHINFO"
    Private Const C_WIP_CMD_INFODEV As String = ":INFO:DEV?"
    Private Const C_WIP_CMD_DEVINFO As String = ":DEVINFO"
    Private Const C_WIP_CMD_DATA_SAMP As String = ":DATA:SAMP"
    Private Const C_WIP_CMD_MEAS_OUTP_CLR As String = ":MEAS:OUTP:CLR?"
    Private Const C_WIP_CMD_MEAS_START As String = ":MEAS:START"
    Private Const C_WIP_CMD_MEAS_STOP As String = ":MEAS:STOP"
    Private Const C_WIP_CMD_MEAS_OUTP_ACK As String = ":MEAS:OUTP:ACK?"
    Private Const C_WIP_CMD_STAT_ALL As String = ":STAT:ALL?"
    Private Const C_WIP_CMD_REC_START As String = ":REC:START"
    Private Const C_WIP_CMD_REC_STOP As String = ":REC:STOP"
#End Region

#Region "定数定義"
    ''' <summary>
    ''' Prefix of the measurement-output replies; the six digits that follow give how many data
    ''' bytes come after the header.
    ''' </summary>
    Private Const C_WIP_CMD_MEAS_OUTP_HEADER As String = "#6"

    Private Const C_DEF_MAKER As String = "OMRON"
    Private Const C_DEF_APLICATION As String = "ESM"
    Private Const C_CH As String = "CH"
    Private Const C_DEV As String = "DEV"
    Private Const C_DELIMIT As String = ","
    Private Const C_QUESTION As String = "?"
    ''' <summary>
    ''' Used to wrap the channel name in :CHINFO replies so a name containing spaces still reads as
    ''' one field.
    ''' </summary>
    Private Const DBLQUOTATION As String = ControlChars.Quote
#End Region

#Region "メンバー変数"
    ''' <summary>
    ''' Parallel to SAMPLE_TIME: the token at index i selects the period in seconds at the same
    ''' index, so both arrays must keep the same length and order.
    ''' </summary>
    Private SAMPLE_STRING() = {"1S", "2S", "5S", "10S", "20S", "30S", "60S", "120S", "300S", "600S", "1200S", "1800S", "1H"}
    ''' <summary>
    ''' Periods in seconds; ExeCmd_DATA_SAMP multiplies by 1000, so "1H" at index 12 becomes 3600 *
    ''' 1000 = 3600000.
    ''' </summary>
    Private SAMPLE_TIME() = {1, 2, 5, 10, 20, 30, 60, 120, 300, 600, 1200, 1800, 3600}
    ''' <summary>
    ''' The measurement object every handler reads from or drives; it is set only by the constructor
    ''' and shared with whoever created it.
    ''' </summary>
    Private m_Measure As clsMeasure
#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal measure As clsMeasure)
        m_Measure = measure
    End Sub
#End Region

#Region "内部列挙定義"
    ''' <summary>
    ''' Bytes sent per channel per sample in the binary output: a 4-byte value, one header byte and
    ''' one alarm byte, 6 in total.
    ''' </summary>
    Private Enum BUFFDATA_SIZE As Integer
        DATA = 4
        HEADER = 1
        ALARM = 1
        TOTAL = (DATA + HEADER + ALARM)
    End Enum
#End Region

#Region "Publicメソッド"
    '機能：コマンドの判定、実行
    '引数：コマンド文字列、応答バッファ
    '戻値：Boolean
    Public Function ChkCmnd(ByVal strCmd As String, ByRef bytResBuff() As Byte) As Boolean
        ' Unrecognised commands fall through to Case Else and count as handled, with bytResBuff
        ' left as the caller passed it.
        Dim blnRet As Boolean = False
        Dim bytSendData As Byte()
        ' A trailing or doubled space produces an extra empty token, so a handler that expects
        ' exactly one or two tokens then returns False.
        Dim strCmdList() As String = Split(Replace(strCmd, vbCrLf, ""), Space(1))

        bytSendData = System.Text.Encoding.ASCII.GetBytes(strCmdList(0))

        ' Handlers that only change state (sampling, start, stop) leave bytResBuff unassigned, so
        ' the caller should not expect a reply for them.
        Select Case strCmdList(0)
            Case C_WIP_CMD_IDN          '機種識別
                blnRet = ExeCmd_IDN(strCmdList, bytResBuff)
            Case C_WIP_CMD_INFOCH        'チャンネル数取得
                blnRet = ExeCmd_INFOCH(strCmdList, bytResBuff)
            Case C_WIP_CMD_CHINFO        'チャンネル情報取得
                blnRet = ExeCmd_CHINFO(strCmdList, bytResBuff)
            Case C_WIP_CMD_INFODEV       '接続機器数取得
                blnRet = ExeCmd_INFODEV(strCmdList, bytResBuff)
            Case C_WIP_CMD_DEVINFO       '接続機器情報取得
                blnRet = ExeCmd_DEVINFO(strCmdList, bytResBuff)
            Case C_WIP_CMD_DATA_SAMP     'サンプリング時間設定
                blnRet = ExeCmd_DATA_SAMP(strCmdList, bytResBuff)
            Case C_WIP_CMD_MEAS_OUTP_CLR '計測時系列データ破棄
                blnRet = ExeCmd_MEAS_OUTP_CLR(strCmdList, bytResBuff)
            Case C_WIP_CMD_MEAS_START    '計測開始
                blnRet = ExeCmd_MEAS_START(strCmdList, bytResBuff)
            Case C_WIP_CMD_MEAS_STOP     '計測停止
                blnRet = ExeCmd_MEAS_STOP(strCmdList, bytResBuff)
            Case C_WIP_CMD_MEAS_OUTP_ACK '計測時系列データ出力
                blnRet = ExeCmd_MEAS_OUTP_ACK(strCmdList, bytResBuff)
            Case C_WIP_CMD_STAT_ALL      '工程設定探索
                blnRet = ExeCmd_STAT_ALL(strCmdList, bytResBuff)
            Case C_WIP_CMD_REC_START      'トレース開始
                blnRet = ExeCmd_REC_START(strCmdList, bytResBuff)
            Case C_WIP_CMD_REC_STOP      '記録停止
                blnRet = ExeCmd_REC_STOP(strCmdList, bytResBuff)
            Case Else
                blnRet = True
        End Select
        Return blnRet

    End Function

#End Region

#Region "Privateメソッド"
    '*IDN?
    Private Function ExeCmd_IDN(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean

        Dim strCmd As String = ""
        Dim strMaker As String = C_DEF_MAKER
        Dim strApplication As String = C_DEF_APLICATION
        Dim strVersion As String

        Dim blnRet As Boolean = False

        Try

            ' Any argument after *IDN? makes the command fail with False and no reply.
            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If

            ' The version reported is the running assembly's version string.
            strVersion = My.Application.Info.Version.ToString

            ' Turning "?" into a space makes the reply echo the command name followed by the data,
            ' e.g. "*IDN " then the comma-separated maker, application and version.
            strCmd = Replace(strCmdData(0), C_QUESTION, Space(1))

            strCmd = strCmd & strMaker & C_DELIMIT & strApplication & C_DELIMIT & strVersion
            strCmd = strCmd & vbCrLf
            bytResBuff = System.Text.Encoding.Default.GetBytes(strCmd)
            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function
    '":INFO:CH?"
    Private Function ExeCmd_INFOCH(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""
        Dim intCHNum As Integer
        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If

            ' With 8 channels configured, the reply is ":INFO:CH 8" plus CR/LF.
            intCHNum = m_Measure.CHNum

            strCmd = Replace(strCmdData(0), C_QUESTION, Space(1))
            strCmd = strCmd & intCHNum
            strCmd = strCmd & vbCrLf

            bytResBuff = System.Text.Encoding.Default.GetBytes(strCmd)

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function
    ''' <summary>
    ''' Replies to ":CHINFO CHn?" with the stored settings of channel n, where n counts from 1.
    ''' </summary>
    Private Function ExeCmd_CHINFO(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim intCHNo As Integer              ':CHINFO に続くパラメータ
        Dim intMeasKind As Integer          '計測種別
        Dim bytDid As Byte                  '計測器DID
        Dim bytSid As Byte                  '計測器SID
        Dim intCoefficient As Integer       '補正値（十進数）
        Dim strName As String               ':CHINFO パラメータで指定したチャンネル名

        Dim strCHInfo As String = ""

        Try
            If Not strCmdData.Length = 2 Then
                Return blnRet
            End If

            ' A parameter not starting with "CH" leaves intCHNo at 0, which the range check below
            ' turns into a silent success.
            If Left(strCmdData(1), C_CH.Length) = C_CH Then
                ' For "CH3?" the "?" is removed and Mid starts after "CH", giving "3"; text that
                ' is not a number after "CH" throws, so the catch makes the command return False.
                intCHNo = Mid(Replace(strCmdData(1), C_QUESTION, ""), C_CH.Length + 1)
            End If

            ' A channel number outside 1 to CHNum sends no reply but still returns True.
            If intCHNo >= 1 AndAlso intCHNo <= m_Measure.CHNum Then
                ' The default indexer of clsMeasure is zero-based, hence the minus one: "CH1"
                ' reads element 0.
                With m_Measure(CInt(intCHNo) - 1)
                    intCHNo = .CHNo
                    bytDid = .Did
                    bytSid = .Sid
                    intMeasKind = .MeasKind
                    strName = .Name
                    intCoefficient = .Coefficient
                End With

                ' The reply echoes the parameter without "?", e.g. ":CHINFO CH3 " followed by the
                ' fields.
                strCHInfo = strCmdData(0) & Space(1) & Replace(strCmdData(1), C_QUESTION, "") & Space(1)
                ' DID and SID go out in hexadecimal, while the measurement kind and the
                ' coefficient stay decimal.
                strCHInfo = strCHInfo & Hex(bytDid) & Space(1) & Hex(bytSid) & Space(1) & intMeasKind & Space(1) & DBLQUOTATION & strName & DBLQUOTATION & Space(1) & intCoefficient
                strCHInfo = strCHInfo & vbCrLf

                bytResBuff = System.Text.Encoding.Default.GetBytes(strCHInfo)
            End If

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try
        Return blnRet

    End Function
    '":INFO:DEV?"
    Private Function ExeCmd_INFODEV(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""
        Dim intDevNum As Integer
        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If

            intDevNum = 0
            ' A device list of Nothing is reported as zero devices rather than throwing.
            If Not IsNothing(m_Measure.Device) Then
                intDevNum = m_Measure.Device.Length
            End If

            strCmd = Replace(strCmdData(0), C_QUESTION, Space(1))
            strCmd = strCmd & intDevNum
            strCmd = strCmd & vbCrLf

            bytResBuff = System.Text.Encoding.Default.GetBytes(strCmd)

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function
    ':DEVINFO
    Private Function ExeCmd_DEVINFO(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim intDevNum As Integer            ':DEVINFO に続くパラメータ
        Dim intCHNum As Integer             ':DEVINFO に続くパラメータの計測器のチャンネル数
        Dim intNWNo As Integer
        Dim strDevice As String
        Dim intFormat As Integer
        Dim intProtocol As Integer
        Dim strIPAddress As String
        Dim intIPPort As Integer
        Dim intUSBPort As Integer
        Dim strCOMNum As String
        Dim strSerialNo As String
        Dim strDevInfo As String = ""

        Try

            If Not strCmdData.Length = 2 Then
                Return blnRet
            End If

            ' Parsed like :CHINFO: "DEV2?" yields 2, a missing "DEV" prefix leaves 0, and
            ' non-numeric text throws and returns False.
            If Left(strCmdData(1), C_DEV.Length) = C_DEV Then
                intDevNum = Mid(Replace(strCmdData(1), C_QUESTION, ""), C_DEV.Length + 1)
            End If

            ' With no device list, or a number outside 1 to its length, no reply is sent and the
            ' command still succeeds.
            If Not IsNothing(m_Measure.Device) AndAlso intDevNum >= 1 AndAlso intDevNum <= m_Measure.Device.Length Then

                With m_Measure.Device(intDevNum - 1)
                    intNWNo = .NWNo                               'ネットワークNo.
                    strDevice = .Name                             '機器名称
                    intFormat = .ComFormat                        '出力フォーマット
                    intProtocol = .Protocol                       '通信プロトコル
                    strIPAddress = .IPAddress                     'IP アドレス
                    intIPPort = .IPPort                           'IPポート
                    intUSBPort = .USBPort                         'USBポート
                    intCHNum = .CHNum                             '機器内チャンネル数
                    strCOMNum = .COMNum                           'COM番号
                    strSerialNo = .SerialNum                      'シリアル番号
                End With
                ' A blank serial number is replaced by the device name so the last field of the
                ' reply is never empty.
                If strSerialNo = "" Then
                    strSerialNo = strDevice
                End If

                strDevInfo = strCmdData(0) & Space(1) & Replace(strCmdData(1), C_QUESTION, "") & Space(1)
                ' The network number, format, protocol, IP port, USB port and channel count go out
                ' in hexadecimal; the name, IP address, COM number and serial number are sent as
                ' stored, so any of them containing a space would split into extra fields.
                strDevInfo = strDevInfo & Hex(intNWNo) & Space(1) & strDevice & Space(1) & Hex(intFormat) & Space(1) & Hex(intProtocol) & Space(1) & strIPAddress & Space(1) & Hex(intIPPort) & Space(1) & Hex(intUSBPort) & Space(1) & Hex(intCHNum) & Space(1) & strCOMNum & Space(1) & strSerialNo
                strDevInfo = strDevInfo & vbCrLf

                bytResBuff = System.Text.Encoding.Default.GetBytes(strDevInfo)
            End If

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try
        Return blnRet

    End Function
    '":DATA:SAMP "
    Private Function ExeCmd_DATA_SAMP(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""
        Dim intIdx As Integer
        Dim intSamp As UInteger = 0

        Try

            If Not strCmdData.Length = 2 Then
                Return blnRet
            End If

            ' Every entry is checked, and a token matching none of them changes nothing while the
            ' command still returns True.
            For intIdx = LBound(SAMPLE_STRING) To UBound(SAMPLE_STRING)
                If strCmdData(1) = SAMPLE_STRING(intIdx) Then
                    ' "30S" at index 5 gives 30 * 1000 = 30000, so Sample is held in milliseconds.
                    intSamp = CUInt(SAMPLE_TIME(intIdx)) * 1000
                    ' The period is changed only while MeasCondition is False; during a running
                    ' measurement the command is accepted but ignored.
                    If Not m_Measure.MeasCondition Then
                        m_Measure.Sample = intSamp
                    End If
                End If
            Next


            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function
    '計測時系列データ
    '":MEAS:OUTP:CLR?"
    Private Function ExeCmd_MEAS_OUTP_CLR(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""
        Dim intCnt As Integer       'バッファに溜まっている計測データ数格納用
        Dim intCHNum As Integer     'チャンネル数格納用
        Dim intDataSize As Integer  '送信するデータバイト数格納用

        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If

            ' The count used for the size is read after ClearBuffer, so the header reports
            ' whatever Counter holds once the clear has run.
            m_Measure.ClearBuffer(255)
            intCnt = m_Measure.Counter
            intCHNum = m_Measure.CHNum
            ' Bytes per sample row are channels times 6; for example, 3 samples on 2 channels give
            ' 3 * 2 * 6 = 36.
            intDataSize = (intCnt * intCHNum * BUFFDATA_SIZE.TOTAL)

            ' Format pads to six digits, so 36 becomes "#6000036"; this reply has no CR/LF and no
            ' data bytes after it.
            strCmd = C_WIP_CMD_MEAS_OUTP_HEADER & Format(intDataSize, "000000")

            bytResBuff = System.Text.Encoding.Default.GetBytes(strCmd)

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function
    '":MEAS:START"
    Private Function ExeCmd_MEAS_START(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""

        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If

            ' Starting is skipped when a measurement is already running, so repeating the command
            ' does not start the timer a second time.
            If Not m_Measure.MeasCondition Then
                m_Measure.StartTimer()
            End If
            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function
    '":MEAS:STOP"
    Private Function ExeCmd_MEAS_STOP(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""

        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If

            ' Stopping only acts while a measurement runs; after StopTimer the handler waits 50 ms
            ' before returning its result.
            If m_Measure.MeasCondition Then
                m_Measure.StopTimer()
                System.Threading.Thread.Sleep(50)
            End If

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function

    ''' <summary>
    ''' Sends every buffered sample as one binary block: the "#6" size header followed by one record
    ''' per sample row.
    ''' </summary>
    Private Function ExeCmd_MEAS_OUTP_ACK(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""
        Dim BuffData(,) As clsMeasure.BufferData
        Dim intCnt As Integer       'バッファに溜まっている計測データ数格納用
        Dim intCHNum As Integer     'チャンネル数格納用
        Dim intDataSize As Integer  '送信するデータバイト数格納用
        Dim bytCmdBuff() As Byte
        Dim bytOutBuff() As Byte
        Dim uintVal As UInteger

        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If

            ' Counter is read before the buffer is cloned, and only the first intCnt rows of the
            ' clone are encoded.
            intCnt = m_Measure.Counter
            BuffData = DirectCast(m_Measure.Buffer.Clone(), clsMeasure.BufferData(,))
            intCHNum = m_Measure.CHNum    '機種設定にあらかじめ設定してある[接続ユニットのチャンネル数]を取得
            intDataSize = (intCnt * intCHNum * BUFFDATA_SIZE.TOTAL)

            strCmd = C_WIP_CMD_MEAS_OUTP_HEADER & Format(intDataSize, "000000")
            bytCmdBuff = System.Text.Encoding.Default.GetBytes(strCmd)

            ' The reply is sized for the header plus all data bytes; with 36 data bytes and the
            ' 8-byte header "#6000036" it holds 44 bytes.
            ReDim bytResBuff(0 To bytCmdBuff.Length + intDataSize - 1)
            bytCmdBuff.CopyTo(bytResBuff, 0)


            If intDataSize > 0 Then
                ReDim bytOutBuff(0 To intDataSize - 1)

                'データ取得
                For intTimesCh1 = 0 To intCnt - 1
                    ' The channel index runs over the buffer's second dimension, while the record
                    ' offsets below are computed from CHNum.
                    For intChIdx = LBound(BuffData, 2) To UBound(BuffData, 2)
                        If BuffData(intTimesCh1, intChIdx).MeasVal < 0 Then
                            ' Negative values are turned into their 32-bit two's-complement
                            ' pattern: -5 gives (5 Xor FFFFFFFF) + 1 = FFFFFFFB in hex.
                            uintVal = ((BuffData(intTimesCh1, intChIdx).MeasVal * -1) Xor "&HFFFFFFFF") + 1
                        Else
                            uintVal = BuffData(intTimesCh1, intChIdx).MeasVal
                        End If
                        ' Each value is written big-endian into 4 bytes, with channel i at offset
                        ' i * 4 within the record of sample t, which starts at t * CHNum * 6.
                        bytOutBuff(intTimesCh1 * intCHNum * BUFFDATA_SIZE.TOTAL + intChIdx * BUFFDATA_SIZE.DATA) = (uintVal And &HFF000000UI) >> 24
                        bytOutBuff(intTimesCh1 * intCHNum * BUFFDATA_SIZE.TOTAL + intChIdx * BUFFDATA_SIZE.DATA + 1) = (uintVal And &HFF0000UI) >> 16
                        bytOutBuff(intTimesCh1 * intCHNum * BUFFDATA_SIZE.TOTAL + intChIdx * BUFFDATA_SIZE.DATA + 2) = (uintVal And &HFF00UI) >> 8
                        bytOutBuff(intTimesCh1 * intCHNum * BUFFDATA_SIZE.TOTAL + intChIdx * BUFFDATA_SIZE.DATA + 3) = (uintVal And &HFFUI)
                        ' After all value bytes come one header byte per channel and then one
                        ' alarm byte per channel; with 2 channels a record is values at 0 to 7,
                        ' headers at 8 and 9, alarms at 10 and 11.
                        bytOutBuff(intTimesCh1 * intCHNum * BUFFDATA_SIZE.TOTAL + (intChIdx + (BUFFDATA_SIZE.DATA * intCHNum))) = BuffData(intTimesCh1, intChIdx).Header
                        bytOutBuff(intTimesCh1 * intCHNum * BUFFDATA_SIZE.TOTAL + (intChIdx + ((BUFFDATA_SIZE.DATA + BUFFDATA_SIZE.HEADER) * intCHNum))) = BuffData(intTimesCh1, intChIdx).Alarm
                    Next
                Next

                ' The encoded data is placed directly after the header bytes; when there are no
                ' samples the reply is the header alone, "#6000000".
                bytOutBuff.CopyTo(bytResBuff, bytCmdBuff.Length)
            End If
            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function


    '工程設定探索
    ':STAT:ALL?
    Private Function ExeCmd_STAT_ALL(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""

        Dim strMode As String = ""

        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If

            '計測動作モードからコマンドに変換
            m_Measure.RS(strMode)

            strCmd = Replace(strCmdData(0), C_QUESTION, Space(1))

            strCmd = strCmd & strMode
            strCmd = strCmd & vbCrLf

            bytResBuff = System.Text.Encoding.Default.GetBytes(strCmd)

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function
    'csv保存
    Private Function ExeCmd_REC_START(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""
        Dim intKD As Integer
        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If
            '記録開始CSV作成
            m_Measure.StartRec(intKD)

            ' A code of 0 replies "OK"; any other code replies "NG" with the code in hexadecimal,
            ' e.g. 26 gives "NG 1A".
            If intKD = 0 Then
                strCmd = "OK"
            Else
                strCmd = "NG" & Space(1) & Hex(intKD)
            End If
            strCmd = strCmd & vbCrLf

            bytResBuff = System.Text.Encoding.Default.GetBytes(strCmd)

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function
    'csv保存停止
    Private Function ExeCmd_REC_STOP(ByVal strCmdData() As String, ByRef bytResBuff() As Byte) As Boolean
        Dim blnRet As Boolean = False
        Dim strCmd As String = ""
        Dim intKD As Integer
        Try

            If Not strCmdData.Length = 1 Then
                Return blnRet
            End If
            '記録停止
            m_Measure.StopRec(intKD)

            ' "OK" for a zero code, otherwise "NG" followed by the code in hexadecimal, ended with
            ' CR/LF.
            If intKD = 0 Then
                strCmd = "OK"
            Else
                strCmd = "NG" & Space(1) & Hex(intKD)
            End If
            strCmd = strCmd & vbCrLf

            bytResBuff = System.Text.Encoding.Default.GetBytes(strCmd)

            blnRet = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return blnRet

    End Function


#End Region

End Class
