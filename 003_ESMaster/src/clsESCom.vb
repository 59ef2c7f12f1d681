''' <summary>
''' Builds and parses the hex-text frames exchanged with a wireless parent unit and its child nodes.
''' Each fncGetCmd_ builder picks a Cmd1/Cmd2 pair and the addresses, then calls the field-level
''' fncCreateCmd. That overload writes each byte as two hex digits and passes the string to the
''' second overload, which wraps it as header "AA55", size byte, payload, XOR checksum and CR/LF. A
''' reply is checked with fncChkRes, whose format and result codes fncCmdErrMsg can turn into text.
''' DataFromRsv then cuts out the payload bytes, and the matching fncGet parser decodes them. The
''' only instance state is the checksum switch, which affects reply checking only.
''' </summary>
Public Class clsESCom

    '定数
    Private Const DEF_ES_HEADER As String = "AA55"
    ''' <summary>
    ''' Every frame starts with these four hex characters, the bytes AA and 55; both checksum
    ''' routines XOR them in with the rest of the frame.
    ''' </summary>
    Private Const DEF_START_CHAR As String = "AA55"
    ''' <summary>
    ''' Frames end with CR/LF; fncChkRes and DataFromRsv strip every occurrence before reading fixed
    ''' hex positions.
    ''' </summary>
    Private Const DEF_END_CHAR As String = vbCrLf

    Private Const DEF_MEASNUM_MAX As Byte = 6
    Private Const DEF_ALARM_NUM As Byte = 4

    ''' <summary>
    ''' Records whose DID falls in 50–5F carry three extra 16-bit values that fncGetMeasVal decodes.
    ''' </summary>
    Private Const DEF_OPTION_DID_MIN As Byte = &H50
    Private Const DEF_OPTION_DID_MAX As Byte = &H5F
    Private Const DEF_OPTION_CH As Byte = 3

    ''' <summary>
    ''' Cmd1/Cmd2 pairs select the request: 80/04 device info, 70/01, 70/02 and 70/03 child count,
    ''' info and offset, 51/00 measurement read.
    ''' </summary>
    Private Const DEF_CMD1_U As Byte = &H80
    Private Const DEF_CMD1_NW As Byte = &H70
    Private Const DEF_CMD1_NREQ As Byte = &H51
    Private Const DEF_CMD2_U_VER As Byte = &H4
    Private Const DEF_CMD2_NW_CHILDNUM As Byte = &H1
    Private Const DEF_CMD2_NW_CHILDINFO As Byte = &H2
    Private Const DEF_CMD2_NW_CHILDOFFSET As Byte = &H3
    Private Const DEF_CMD2_NREQ_GET As Byte = &H0
    ''' <summary>
    ''' Bytes per node record in a measurement reply; also the unit of the size byte when its bit 7
    ''' is set.
    ''' </summary>
    Private Const DEF_NREQ_BLOCKSIZE As Byte = 32

    ''' <summary>
    ''' Every builder here sends FF as the sequence number.
    ''' </summary>
    Private Const DEF_SEQ_NOTHING As Byte = &HFF

    Private Const DEF_NWID_DEF As Byte = &HF0


    '＝＝＝列挙体＝＝＝
    '動作確認用コマンド用
    Public Enum EN_RES_CODE As Integer
        ''' <summary>
        ''' Result code read from frame byte 13; fncCmdErrMsg has messages for ERR_HARD, ERR_FROM
        ''' and ERR_NONSUPO.
        ''' </summary>
        OK = 0
        ERR_HARD
        ERR_FROM
        ERR_DUMMY1
        ERR_DUMMY2
        ERR_NONSUPO
    End Enum
    ''' <summary>
    ''' Format code read from frame byte 3; ERR_CRC is also set locally when the checksum does not
    ''' match.
    ''' </summary>
    Public Enum EN_FMT_CODE As Integer
        OK = 0
        ERR_DUMMY1
        ERR_FORMAT
        ERR_CRC
        ERR_SIZE
    End Enum
    Public Enum EN_MEAS_RSLT As Integer
        OK = 0
        NON_MEAS
        ERR_MEAS
        ERR_HARD
    End Enum

    ''' <summary>
    ''' EN_ID_PC is the source address of every request built here; EN_ID_DIRECT.DID is the
    ''' destination DID of the non-measurement requests.
    ''' </summary>
    Private Enum EN_ID_PC As Byte
        '子機の親機パラメータ初期値
        NWID = &H0
        DID = &H0
        SID = &H0
    End Enum
    Private Enum EN_ID_DIRECT As Byte
        '子機の親機パラメータ初期値
        NWID = &HF0
        DID = &HF0
        SID = &HF0
    End Enum
    Private Enum EN_ID_UTU As Byte
        '子機の親機パラメータ初期値
        NWID = &HF0
        DID = &H0
        SID = &H1
    End Enum
    ''' <summary>
    ''' Byte counts of the frame fields; SEND_TOTAL 13 is the sum of the fields through CMDCODE
    ''' (2+1+1+1+1+3+3+1), and RECV_TOTAL adds the FMTCHK byte.
    ''' </summary>
    Private Enum EN_CMD_SIZE As Byte
        'コマンドのサイズ
        HEADER = 2
        DATASIZE = 1
        SEQNO = 1
        CMD1 = 1
        CMD2 = 1
        SENDTO = 3
        SENDFROM = 3
        CMDCODE = 1
        FMTCHK = 1
        SEND_TOTAL = 13
        RECV_TOTAL = 14
    End Enum
    Public Enum EN_CHKSUM As Integer
        CHKSUM_OFF
        CHKSUM_ON
    End Enum

    Public Structure ST_NREQ
        Dim Did As Byte
        Dim Sid As Byte
        Dim Alarm As Byte
        Dim DataNum As Integer
        Dim Dcml As Byte
        Dim DeviceErr As Byte
        Dim Val() As Integer
        Dim Rssi As Byte
        Dim Retry As Byte
    End Structure

    ''' <summary>
    ''' Only fncChkRes reads this; outgoing frames always carry a checksum byte regardless.
    ''' </summary>
    Private m_ChkSum As EN_CHKSUM
    Private m_Msg As String

    ''' <summary>
    ''' Checksum verification of replies is on unless the caller passes CHKSUM_OFF.
    ''' </summary>
    Public Sub New(Optional ByVal chkSumType As EN_CHKSUM = EN_CHKSUM.CHKSUM_ON)
        ChkSum = chkSumType
    End Sub

    Public ReadOnly Property StartChar() As String
        Get
            Return DEF_START_CHAR
        End Get
    End Property
    Public ReadOnly Property EndChar() As String
        Get
            Return DEF_END_CHAR
        End Get
    End Property
    ''' <summary>
    ''' Typed Integer, so any value other than CHKSUM_ON turns reply checksum verification off.
    ''' </summary>
    Public Property ChkSum() As Integer
        Get
            Return m_ChkSum
        End Get
        Set(ByVal Value As Integer)
            m_ChkSum = Value
        End Set
    End Property

    'コマンド作成
    Public Function fncCreateCmd(ByRef RsltCmd As String, _
                                 ByVal SeqNo As Byte, _
                                 ByVal Cmd1 As Byte, _
                                 ByVal Cmd2 As Byte, _
                                 ByVal SendTo_NW As Byte, _
                                 ByVal SendTo_DID As Byte, _
                                 ByVal SendTo_SID As Byte, _
                                 ByVal SendFrom_NW As Byte, _
                                 ByVal SendFrom_DID As Byte, _
                                 ByVal SendFrom_SID As Byte, _
                                 Optional ByVal DataSize As Integer = 0, _
                                 Optional ByVal Data As Long = 0) As Boolean
        On Error GoTo ErrHandle

        Dim sData As String

        sData = ""
        fncCreateCmd = False

        ' Each byte becomes exactly two uppercase hex digits; Right keeps the last two, so 5 gives
        ' "05".
        sData += Right("00" & Hex(SeqNo), 2)
        sData += Right("00" & Hex(Cmd1), 2)
        sData += Right("00" & Hex(Cmd2), 2)
        sData += Right("00" & Hex(SendTo_NW), 2)
        sData += Right("00" & Hex(SendTo_DID), 2)
        sData += Right("00" & Hex(SendTo_SID), 2)
        sData += Right("00" & Hex(SendFrom_NW), 2)
        sData += Right("00" & Hex(SendFrom_DID), 2)
        sData += Right("00" & Hex(SendFrom_SID), 2)
        ' Fixed FF byte fills the tenth slot after sequence, the two command bytes and the two
        ' three-byte addresses.
        sData += "FF"
        ' At most four data bytes are sent; Right keeps the low-order DataSize bytes of the
        ' eight-digit value, e.g. Data=&H1234 with DataSize 1 gives "34".
        If DataSize > 4 Then
            DataSize = 4
        End If
        If DataSize > 0 Then
            sData += Right("00000000" & Hex(Data), DataSize * 2)
        End If

        ' Framing and validation happen in the other overload; its result becomes this one's, and
        ' a runtime error leaves False.
        fncCreateCmd = fncCreateCmd(RsltCmd, sData)

        'OK
ErrHandle:
    End Function

    'コマンド作成
    Public Function fncCreateCmd(ByRef RsltCmd As String, _
                                 ByVal sData As String) As Boolean
        ' Validates the payload, prefixes header and byte count, then appends the XOR checksum and
        ' CR/LF; RsltCmd is written only when every step succeeds.
        On Error GoTo ErrHandle

        Dim lCrc As Long
        Dim size As Integer
        Dim sCmd As String

        fncCreateCmd = False

        'データチェック

        If fncChkCmd(sData) = False Then
            Exit Function
        End If

        'データ重複して作成
        sCmd = DEF_ES_HEADER

        'データサイズ算定
        size = Len(sData) \ 2
        ' Size counts payload bytes only, not header, size or checksum; e.g. a 20-character
        ' payload gives "0A".
        sCmd += Right("00" & Hex(size), 2)

        'データ
        sCmd += sData

        'チェックサム
        subClcCRC(sCmd, lCrc)
        ' The checksum is the XOR of every byte so far, header and size included; e.g. AA xor 55 =
        ' FF before the size byte is folded in.
        sCmd += Right("00" & Hex(lCrc), 2)

        'エンドキャラ
        sCmd += DEF_END_CHAR
        RsltCmd = sCmd
        fncCreateCmd = True

        'OK
ErrHandle:
    End Function

    'データチェック
    Private Function fncChkCmd(ByVal sCmd As String) As Boolean
        ' Accepts only an even-length string whose every two-character pair parses as hex; an
        ' empty string passes because the loop does not run.
        On Error GoTo ErrHandle
        Dim i As Integer

        fncChkCmd = False

        'データ0文字目,ただ2でわった余りをとる
        If Len(sCmd) Mod 2 = 0 Then
            For i = 1 To Len(sCmd) Step 2
                If IsNumeric("&H" & Mid(sCmd, i, 2)) = False Then
                    'NG
                    Exit Function
                End If
            Next i

            fncChkCmd = True
        End If

        'OK
ErrHandle:
    End Function

    ''' <summary>
    ''' XORs each two-character hex pair into lCRC starting from 0, so the result fits one byte;
    ''' parsing stops at the first non-hex pair, leaving the XOR of the pairs before it.
    ''' </summary>
    Private Sub subClcCRC(ByVal sCmd As String, _
                          ByRef lCRC As Long)
        Dim i As Integer


        Try
            '初期化
            lCRC = 0

            'すべてのデータ
            For i = 1 To Len(sCmd) Step 2
                If IsNumeric("&H" & Mid(sCmd, i, 2)) = False Then
                    Exit Sub
                End If
                lCRC = lCRC Xor CInt("&H" & Mid(sCmd, i, 2))
            Next i

        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try

    End Sub


    'レスポンスチェック
    Public Function fncChkRes(ByVal sRes As String, _
                              ByRef iFormat As Integer, _
                              ByRef iRes As Integer) As Boolean
        ' Checks run in a fixed order: CR/LF removal, optional checksum, format code, then result
        ' code. iFormat gets ERR_CRC on a checksum mismatch and otherwise the reply's format code;
        ' iRes is read only after the format code is OK. Returns True only when every step passed.
        On Error GoTo ErrHandle

        fncChkRes = False

        '改行文字をとる
        sRes = Replace(sRes, DEF_END_CHAR, "")

        'CRCチェック OFFの場合はスキップ
        If m_ChkSum = EN_CHKSUM.CHKSUM_ON Then
            If fncChkCRC(sRes) = False Then
                iFormat = EN_FMT_CODE.ERR_CRC
                Exit Function
            End If
        End If

        'データ正常チェック
        If fncChkFormatCode(sRes, iFormat) = False Then
            Exit Function
        End If
        '正常なら動作判定
        If iFormat = EN_FMT_CODE.OK Then
            If fncChkResCode(sRes, iRes) = False Then
                Exit Function
            End If
        End If

        fncChkRes = True
        'OK
ErrHandle:
    End Function

    Private Function fncChkCRC(ByVal sRes As String) As Boolean
        '       引き数 sRes 応答コマンド

        Dim rtn As Boolean
        Dim i As Integer
        Dim lRslt As Integer
        Dim lCRC As Integer

        rtn = False


        Try
            ' The received checksum is the last two hex digits; a value of 00 is accepted without
            ' comparison.
            lCRC = CInt("&H" + Right(sRes, 2))

            If lCRC = 0 Then
                rtn = True
                Exit Try
            End If

            '一度XORをとる
            For i = 1 To Len(sRes) - 2 Step 2
                ' XORs every byte before the checksum, header included, to compare with the
                ' received value.
                lRslt = lRslt Xor CInt("&H" + Mid(sRes, i, 2))
            Next i

            '元の図ったものが送付されているか？
            If lCRC = lRslt Then
                rtn = True
            End If

        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try

        'OK
        Return rtn

    End Function

    Private Function fncChkFormatCode(ByVal sRes As String, _
                               ByRef iRslt As Integer) As Boolean
        '備考
        '親機自体の動作が失敗しているか？
        '　⇒　通信Timeout

        Dim rtn As Boolean
        rtn = False

        Try
            ' The format code is the fourth byte, right after the AA55 header and size byte
            ' (characters 7–8); only 00 counts as OK.
            iRslt = CInt("&H" + Mid(sRes, 7, 2))

            If iRslt = EN_FMT_CODE.OK Then
                rtn = True
            End If
        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try

        'OK
        Return rtn

    End Function

    'レスポンスチェック
    Private Function fncChkResCode(ByVal sRes As String, _
                                   ByRef iRslt As Integer) As Boolean
        '備考
        '親機自体の動作が失敗しているか？
        '　⇒　通信Timeout

        Dim rtn As Boolean
        rtn = False

        Try
            ' The result code is byte 13 of the frame (characters 27–28), the byte just before the
            ' payload that DataFromRsv copies from byte 14.
            iRslt = CInt("&H" + Mid(sRes, 27, 2))
            rtn = True
        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try

        'OK
        Return rtn

    End Function

    'エラーコードからメッセージ作成(汎用)
    Public Function fncCmdErrMsg(ByVal iFormat As EN_FMT_CODE, _
                                 ByVal iRes As EN_RES_CODE) As String

        Dim rtn As String
        rtn = ""

        ' Returns an empty string when there is nothing to report or the code has no message, e.g.
        ' OK/OK or the ERR_DUMMY codes; result codes are examined only when the format code is OK.
        Select Case iFormat
            Case EN_FMT_CODE.OK
                Select Case iRes
                    Case EN_RES_CODE.ERR_HARD
                        rtn = My.Resources.IDS_MSG_ESCOM_RES_ERR_HARD
                    Case EN_RES_CODE.ERR_FROM
                        rtn = My.Resources.IDS_MSG_ESCOM_RES_ERR_FROM
                    Case EN_RES_CODE.ERR_NONSUPO
                        rtn = My.Resources.IDS_MSG_ESCOM_RES_ERR_NONSUPO
                    Case Else
                End Select

            Case EN_FMT_CODE.ERR_SIZE
                rtn = My.Resources.IDS_MSG_ESCOM_FMT_ERR_SIZE
            Case EN_FMT_CODE.ERR_FORMAT
                rtn = My.Resources.IDS_MSG_ESCOM_FMT_ERR_FORMAT
            Case EN_FMT_CODE.ERR_CRC
                rtn = My.Resources.IDS_MSG_ESCOM_FMT_ERR_CRC
        End Select

        Return rtn

    End Function

    '受信データからデータ部のみを返却
    '   Parameters
    '       Data        :   格納先
    '       ResBuff     :   受信データ
    Public Sub DataFromRsv(ByRef Data() As Byte, ByVal ResBuff As String)

        Dim tByte As Integer
        Dim lIndex As Integer
        '改行文字をとる
        ResBuff = Replace(ResBuff, DEF_END_CHAR, "")

        'データ(データの長さを算出)
        tByte = CByte("&H" + Mid(ResBuff, 5, 2))
        If (tByte And &H80) > 0 Then
            tByte = CInt(tByte And &H7F)
            tByte *= DEF_NREQ_BLOCKSIZE
            tByte += 11 + 1
        End If


        ' Payload length is the size minus 12, e.g. size &H0E gives 2 bytes and &H82 gives 64; a
        ' size of 12 gives an empty array, and a smaller one makes ReDim throw to the caller, as
        ' this Sub has no handler.
        ReDim Data(tByte - 11 - 1)

        For lIndex = 0 To UBound(Data)
            ' Payload byte n is frame byte n+14, i.e. hex characters (n+14)*2+1 and the next; byte
            ' 0 thus starts at character 29, after the result code.
            Data(lIndex) = CByte("&H" + Mid(ResBuff, (lIndex + 14) * 2 + 1, 2))
        Next

    End Sub

    'デバイスキャンコマンド
    Public Function fncGetCmd_DeviceInfo(ByRef Cmd As String) As Boolean

        Dim rtn As Boolean
        Dim sCmd As String

        sCmd = ""
        Dim Cmd1, Cmd2, SendTo_DID, SendTo_SID, SendTo_NW As Byte

        '初期化
        rtn = False

        ' コマンド作成
        Cmd1 = DEF_CMD1_U
        Cmd2 = DEF_CMD2_U_VER

        ' Addresses network F0, DID F0, SID F0 from 00/00/00 with sequence FF; the child count,
        ' info and offset requests use the same addressing.
        SendTo_NW = &HF0
        SendTo_DID = EN_ID_DIRECT.DID
        SendTo_SID = &HF0
        rtn = fncCreateCmd(Cmd, DEF_SEQ_NOTHING, Cmd1, Cmd2, SendTo_NW, SendTo_DID, SendTo_SID, EN_ID_PC.NWID, EN_ID_PC.DID, EN_ID_PC.SID)

        'OK
        Return rtn

    End Function

    'デバイスキャンコマンド
    '   DIdに対するバージョンの取り込み
    Public Function fncGetDeviceInfo(ByVal Data() As Byte, _
                                     ByRef Did As Byte, _
                                     ByRef Version As Decimal, _
                                     ByRef SerialNum As String) As Boolean

        Dim rtn As Boolean
        Dim tData As String
        Dim chr(7) As Byte
        Dim lIndex As Integer

        tData = ""
        rtn = False
        Try
            ' Byte 0 is the DID; bytes 1 and 2 form the version as "major.minor" text, e.g. 1 and
            ' 2 give 1.2, and 1 and 50 give 1.5 as a number, equal to 1 and 5.
            Did = Data(0)

            If Decimal.TryParse(CStr(Data(1)) & "." & CStr(Data(2)), Version) = False Then
                Version = 0
            End If

            SerialNum = ""

            ' The serial number is the eight bytes at positions 4–11, read as ASCII with padding
            ' NULs trimmed; shorter payloads leave it empty.
            If Data.Length >= 12 Then
                For lIndex = 0 To 7
                    chr(lIndex) = Data(lIndex + 4)
                Next
                SerialNum = System.Text.Encoding.ASCII.GetString(chr).Trim(vbNullChar)
            End If

            rtn = True
        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try

        Return rtn

    End Function


    'ノード数取得コマンド
    Public Function fncGetCmd_ChildNum(ByRef Cmd As String) As Boolean

        Dim rtn As Boolean
        Dim sCmd As String

        sCmd = ""
        Dim Cmd1, Cmd2, SendTo_DID, SendTo_SID, SendTo_NW As Byte

        '初期化
        rtn = False

        ' コマンド作成
        Cmd1 = DEF_CMD1_NW
        Cmd2 = DEF_CMD2_NW_CHILDNUM

        SendTo_NW = &HF0
        SendTo_DID = EN_ID_DIRECT.DID
        SendTo_SID = &HF0
        rtn = fncCreateCmd(Cmd, DEF_SEQ_NOTHING, Cmd1, Cmd2, SendTo_NW, SendTo_DID, SendTo_SID, EN_ID_PC.NWID, EN_ID_PC.DID, EN_ID_PC.SID)

        'OK
        Return rtn

    End Function

    '登録ノード数取得
    Public Function fncGetChildNum(ByVal Data() As Byte, _
                                   ByRef ChildNum As Byte) As Boolean

        Dim rtn As Boolean
        Dim tData As String
        tData = ""

        rtn = False
        Try
            ' The child count is the first payload byte; an empty payload throws, shows a message
            ' and returns False.
            ChildNum = Data(0)

            rtn = True
        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try

        Return rtn

    End Function

    '単体情報取得コマンド
    Public Function fncGetCmd_ChildInfo(ByRef Cmd As String, _
                                        ByVal NodeNo As Byte) As Boolean

        Dim rtn As Boolean
        Dim sCmd As String

        sCmd = ""
        Dim Cmd1, Cmd2, SendTo_DID, SendTo_SID, SendTo_NW As Byte

        '初期化
        rtn = False

        ' コマンド作成
        Cmd1 = DEF_CMD1_NW
        Cmd2 = DEF_CMD2_NW_CHILDINFO

        SendTo_NW = &HF0
        SendTo_DID = EN_ID_DIRECT.DID
        SendTo_SID = &HF0
        ' The node number travels as one data byte after the fixed part, e.g. node 3 appends "03".
        rtn = fncCreateCmd(Cmd, DEF_SEQ_NOTHING, Cmd1, Cmd2, SendTo_NW, SendTo_DID, SendTo_SID, _
                           EN_ID_PC.NWID, EN_ID_PC.DID, EN_ID_PC.SID, 1, NodeNo)

        'OK
        Return rtn

    End Function

    'ノード情報取得
    Public Function fncGetChildInfo(ByVal Data() As Byte, _
                                    ByRef MacAdrs As ULong, _
                                    ByRef Did As Byte, _
                                    ByRef Sid As Byte) As Boolean

        Dim rtn As Boolean
        Dim tData As String
        tData = ""

        rtn = False
        Try
            ' DID and SID are payload bytes 0 and 1; a payload shorter than two bytes shows a
            ' message and returns False.
            Did = Data(0)
            Sid = Data(1)

            rtn = True
        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try

        Return rtn

    End Function


    'ノードオフセットコマンド
    Public Function fncGetCmd_ChildOffset(ByRef Cmd As String) As Boolean

        Dim rtn As Boolean
        Dim sCmd As String

        sCmd = ""
        Dim Cmd1, Cmd2, SendTo_DID, SendTo_SID, SendTo_NW As Byte

        '初期化
        rtn = False

        ' コマンド作成
        Cmd1 = DEF_CMD1_NW
        Cmd2 = DEF_CMD2_NW_CHILDOFFSET

        SendTo_NW = &HF0
        SendTo_DID = EN_ID_DIRECT.DID
        SendTo_SID = &HF0
        rtn = fncCreateCmd(Cmd, DEF_SEQ_NOTHING, Cmd1, Cmd2, SendTo_NW, SendTo_DID, SendTo_SID, EN_ID_PC.NWID, EN_ID_PC.DID, EN_ID_PC.SID)

        'OK
        Return rtn

    End Function

    'ノードオフセット取得
    Public Function fncGetChildOffset(ByVal Data() As Byte, _
                                       ByRef ChildOffset As Byte) As Boolean

        Dim rtn As Boolean
        Dim tData As String
        tData = ""

        rtn = False
        Try
            ChildOffset = Data(0)

            rtn = True
        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try

        Return rtn

    End Function

    '測定実行コマンド
    Public Function fncGetCmd_MeasVal(ByRef Cmd As String, _
                                      ByVal Did As Byte, _
                                      ByVal Sid As Byte, _
                                      ByVal NodeNum As Byte) As Boolean

        Dim rtn As Boolean
        Dim sCmd As String

        sCmd = ""
        Dim Cmd1, Cmd2, SendTo_DID, SendTo_SID, SendTo_NW As Byte

        '初期化
        rtn = False

        ' コマンド作成
        If NodeNum = 0 Then
            NodeNum = 1
        End If
        Cmd1 = DEF_CMD1_NREQ
        Cmd2 = DEF_CMD2_NREQ_GET

        SendTo_NW = &HF0
        ' Unlike the other requests, this one goes to the given DID and SID on network F0, with no
        ' data bytes.
        SendTo_DID = Did
        SendTo_SID = Sid
        rtn = fncCreateCmd(Cmd, DEF_SEQ_NOTHING, Cmd1, Cmd2, SendTo_NW, SendTo_DID, SendTo_SID, _
                           EN_ID_PC.NWID, EN_ID_PC.DID, EN_ID_PC.SID)

        'OK
        Return rtn

    End Function

    'ノード情報取得
    Public Function fncGetMeasVal(ByVal Data() As Byte, _
                                  ByRef MeasData() As clsMeasCH) As EN_MEAS_RSLT

        ' Decodes 32-byte node records into consecutive MeasData entries, which the caller must
        ' have allocated and filled with instances. Returns NON_MEAS when the payload holds no
        ' full record, ERR_MEAS when decoding throws, else OK. Each record yields DataNum entries,
        ' plus three more for DIDs 50–5F.
        Dim tData As String
        Dim chr(3) As Byte
        Dim i, DataPnt As Integer
        Dim block_total As Byte
        Dim iNum As Integer = 0

        Dim DidTmp As Byte          'ch0のDID
        Dim SidTmp As Byte          'ch0のSID
        Dim DataNum As Integer      'データ検出数
        Dim Dcml As Byte            '小数点位置
        Dim DeviceErr As Byte       'ch0のデバイスエラー
        Dim ValNum(5) As Integer    'ch毎の測定値
        Dim lIndex As Integer       'ループ用Index
        Dim k As Integer            'アラーム用Index
        Dim bNref As Boolean = False
        Dim lData As Long       'データ
        Dim ioutp As Byte

        tData = ""
        fncGetMeasVal = EN_MEAS_RSLT.ERR_MEAS

        Try
            'ブロック数を計算
            '   ※例えぱ80byteの場合は、(80 - 1) \ 32
            block_total = (Data.Length - 1) \ DEF_NREQ_BLOCKSIZE

            '測定値あり
            If block_total = 0 Then
                Return EN_MEAS_RSLT.NON_MEAS
            End If

            For i = 0 To block_total - 1

                'ID情報
                DidTmp = Data(1 + (DEF_NREQ_BLOCKSIZE * i))
                SidTmp = Data(2 + (DEF_NREQ_BLOCKSIZE * i))

                bNref = False
                If DEF_OPTION_DID_MIN <= DidTmp And DidTmp <= DEF_OPTION_DID_MAX Then
                    bNref = True
                End If

                '設定情報
                For lIndex = 0 To 3
                    ' Shift binds tighter than And, so flag k keeps bit 4+k at its own position:
                    ' &H10, &H20, &H40 or &H80 when set, 0 when clear.
                    chr(lIndex) = Data(3 + (DEF_NREQ_BLOCKSIZE * i)) And &H10 << lIndex
                Next
                '   検出数
                DataNum = Data(3 + (DEF_NREQ_BLOCKSIZE * i)) And &HF

                '   少数点位置
                Dcml = (Data(4 + (DEF_NREQ_BLOCKSIZE * i)) And &HF0) \ 16
                '   ch0デバイスエラー
                DeviceErr = Data(4 + (DEF_NREQ_BLOCKSIZE * i)) And &HF

                '測定データ最大6ch分
                For lIndex = 0 To DataNum - 1

                    ' Value n is four big-endian bytes at record offsets 5+4n to 8+4n; e.g. 00 00
                    ' 01 2C gives 300.
                    lData = Data(5 + (lIndex * 4) + (DEF_NREQ_BLOCKSIZE * i)) * &H1000000L + _
                            Data(6 + (lIndex * 4) + (DEF_NREQ_BLOCKSIZE * i)) * &H10000L + _
                            Data(7 + (lIndex * 4) + (DEF_NREQ_BLOCKSIZE * i)) * &H100L + _
                            Data(8 + (lIndex * 4) + (DEF_NREQ_BLOCKSIZE * i)) * &H1L
                    '符号チェック
                    If lData > Int32.MaxValue Then
                        ' Reinterprets the unsigned reading as signed 32-bit two's complement;
                        ' subtraction binds before Xor, so &HFFFFFFFF gives -(&HFFFFFFFE Xor
                        ' &HFFFFFFFF) = -1.
                        lData = -(lData - 1 Xor CLng("&HFFFFFFFF"))
                    End If
                    ValNum(lIndex) = lData

                Next

                'Nrefの測定値
                If bNref Then
                    For lIndex = 0 To 2

                        ' Extra value n is two big-endian bytes at record offsets 17+2n and 18+2n,
                        ' sign-converted the same way at 16 bits, e.g. FF FE gives -2.
                        lData = Data(17 + (lIndex * 2) + (DEF_NREQ_BLOCKSIZE * i)) * &H100L + _
                                Data(18 + (lIndex * 2) + (DEF_NREQ_BLOCKSIZE * i))

                        '符号チェック
                        If lData > Int16.MaxValue Then
                            lData = -(lData - 1 Xor CLng("&HFFFF"))
                        End If

                        ' The 16-bit readings 32766 and 32767 are moved to the top of the 32-bit
                        ' range instead of staying as ordinary numbers.
                        If lData = Int16.MaxValue - 1 Then
                            lData = Int32.MaxValue - 1
                        End If
                        If lData = Int16.MaxValue Then
                            lData = Int32.MaxValue
                        End If

                        ' Extra values sit after the DataNum regular ones in ValNum.
                        ValNum(lIndex + DataNum) = lData
                    Next
                End If

                '   受信強度
                ioutp = Data(25 + (32 * i))

                '構造体に格納
                iNum = DataPnt
                ' DataPnt is the running write position across records; e.g. if record 0 has 2
                ' values it fills entries 0–1 and record 1 starts at 2.
                DataPnt += DataNum

                For lIndex = 0 To DataNum - 1

                    With MeasData(iNum + lIndex)
                        .Did = DidTmp
                        .Sid = SidTmp
                        ' MeasKind is the value's index within its record.
                        .MeasKind = lIndex
                        For k = 0 To 3
                            .Alarm(k) = chr(k)
                        Next
                        .Dcml = Dcml
                        .DeviceErr = DeviceErr
                        .MeasVal = ValNum(lIndex)
                        .RSSI = fncGetRSSINo(ioutp)
                    End With

                Next

                If bNref Then
                    iNum = DataPnt
                    DataPnt += 3
                    For lIndex = 0 To 2

                        With MeasData(iNum + lIndex)
                            .Did = DidTmp
                            .Sid = SidTmp
                            ' For the three extra values MeasKind is the absolute MeasData index
                            ' rather than the in-record index, and Dcml is fixed at 1.
                            .MeasKind = iNum + lIndex
                            For k = 0 To 3
                                .Alarm(k) = chr(k)
                            Next
                            .Dcml = 1
                            .DeviceErr = DeviceErr
                            .MeasVal = ValNum(DataNum + lIndex)
                            .RSSI = fncGetRSSINo(ioutp)
                        End With

                    Next
                End If

            Next

            fncGetMeasVal = EN_MEAS_RSLT.OK

        Catch ex As System.Exception

            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)

        End Try


        Return fncGetMeasVal

    End Function

    ''' <summary>
    ''' Maps the raw byte to a 0–5 level via -(255 - Data): e.g. 200 gives -55, level 4; 170 gives
    ''' -85, level 2; 0 gives -255, level 0.
    ''' </summary>
    Private Function fncGetRSSINo(ByVal Data As Byte) As Byte

        Dim lVal As Integer

        lVal = CInt(255 - Data) * -1

        Select Case lVal
            Case -50 To 0
                fncGetRSSINo = 5
            Case -75 To -51
                fncGetRSSINo = 4
            Case -80 To -76
                fncGetRSSINo = 3
            Case -89 To -81
                fncGetRSSINo = 2
            Case -254 To -90
                fncGetRSSINo = 1
            Case Else
                fncGetRSSINo = 0
        End Select

    End Function
End Class
