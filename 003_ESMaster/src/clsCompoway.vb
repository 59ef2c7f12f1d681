''' <summary>
''' Builds framed commands and checks framed responses for the active device definition
''' p_Compoway(p_ActiveCompoway). A frame is STX, body, ETX, then one XOR checksum character.
''' </summary>
Public Class clsCompoway
    '---<<CORE>>--------------------------------------------------------------------------------------
    Enum EN_CHKSUM
        ''' <summary>
        ''' With CHKSUM_OFF, fncChkRes only skips checking the checksum of received frames;
        ''' fncCreateCmd appends a checksum character either way.
        ''' </summary>
        CHKSUM_OFF = 0
        CHKSUM_ON = 1
    End Enum

    Enum EN_FMT_CODE
        ''' <summary>
        ''' fncChkRes writes iFormat only on failure, so callers must preset it to OK before the
        ''' call and read it afterwards.
        ''' </summary>
        OK = 0
        ERR_HEADER = 1
        ERR_RESPONSE = 2
        ERR_BCC = 3
    End Enum

    Enum EN_RES_CODE
        ''' <summary>
        ''' The values match the decimal response code that fncChkResCode reads; fncCmdErrMsg maps
        ''' each nonzero value to a resource message.
        ''' </summary>
        OK = 0
        ERR_FINS = 1
        ERR_PARITY = 2
        ERR_FRAMING = 3
        ERR_OVERRAN = 4
        ERR_BCC = 5
        ERR_FORMAT = 6
        ERR_SUBADDRESS = 7
        ERR_FRAME = 8
    End Enum

    Enum EN_COMMAND
        EN_COMMAND_INFO = 0
        EN_COMMAND_MEAS
    End Enum

    Enum EN_COMMAND_ITEM
        EN_COMMAND_NODE = 0
        EN_COMMAND_SUBADDRESS = 1
        EN_COMMAND_SID = 2
        EN_COMMAND_ENDCODE = 2
        EN_COMMAND_MRC = 3
        EN_COMMAND_SRC = 4
        EN_COMMAND_RESPONSE = 5
    End Enum

    Private Const C_DEF_STARTCHAR As Char = Chr(&H2)
    ReadOnly Property StartChar() As Char
        Get
            Return C_DEF_STARTCHAR
        End Get
    End Property

    Private Const C_DEF_ENDCHAR As Char = Chr(&H3)
    ReadOnly Property EndChar() As Char
        Get
            Return C_DEF_ENDCHAR
        End Get
    End Property

    ''' <summary>
    ''' Read only by fncChkRes, so changing it between calls affects only the checking of later
    ''' responses.
    ''' </summary>
    Private m_ChkSum As EN_CHKSUM
    Property ChkSum() As EN_CHKSUM
        Get
            Return m_ChkSum
        End Get
        Set(ByVal value As EN_CHKSUM)
            m_ChkSum = value
        End Set
    End Property

    Enum EN_MEAS_RSLT
        OK = 0
        NON_MEAS = 1
        ERR_MEAS = 2
    End Enum

    ''' <summary>
    ''' Checksum verification is on unless the caller passes CHKSUM_OFF.
    ''' </summary>
    Sub New(Optional ByVal chkSum As EN_CHKSUM = EN_CHKSUM.CHKSUM_ON)
        m_ChkSum = chkSum
    End Sub

    ''' <summary>
    ''' Concatenates the template strings in array order into a body, appends ETX and then the XOR
    ''' of body plus ETX, and finally prepends STX. For body "AB" the BCC is 0x41 Xor 0x42 Xor 0x03
    ''' = 0x00, so the frame is STX, A, B, ETX, 0x00. orgCommand1 does not affect the result.
    ''' </summary>
    Function fncCreateCmd(ByRef RsltCmd As String, ByVal orgCommand() As String, _
                          Optional ByVal orgCommand1 As EN_COMMAND = EN_COMMAND.EN_COMMAND_INFO) _
                           As Boolean
        Dim i As Integer, sTmp As String
        Dim fncRtn As Boolean

        ' Any runtime error jumps to the end with fncRtn still False and RsltCmd left untouched.
        On Error GoTo fncCreateCmd_Err

        fncRtn = False
        sTmp = ""

        '------------------
        '送信データ作成
        '------------------
        For i = orgCommand.GetLowerBound(0) To orgCommand.GetUpperBound(0)
            sTmp = sTmp + orgCommand(i).ToString()
        Next

        sTmp = sTmp + EndChar
        ' The BCC is taken before STX is prepended, so STX is outside the checksum; fncChkBCC
        ' relies on this by starting at the second character.
        sTmp = sTmp + Chr(fncBCC(sTmp))

        sTmp = StartChar + sTmp

        RsltCmd = sTmp

        fncRtn = True

fncCreateCmd_Err:
        fncCreateCmd = fncRtn
    End Function

    ''' <summary>
    ''' XORs the character code of every character, using 1-based Mid. An empty string gives 0.
    ''' </summary>
    Private Function fncBCC(ByVal orgData As String) As Byte
        Dim intLoop As Integer
        Dim intRtn As Byte
        Dim bytSum As Byte = 0

        Try
            For intLoop = 1 To orgData.Length
                bytSum = bytSum Xor Asc(Mid(orgData, intLoop, 1))
            Next

            intRtn = bytSum
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)
        End Try

        Return (intRtn)
    End Function

    Function fncChkRes(ByVal sRes As String, ByRef iFormat As EN_FMT_CODE, ByRef iRes As Integer) As Boolean
        '---
        'チェックサム計算
        '---
        Dim fncRtn As Boolean

        fncRtn = False

        '---
        'STX～ETX取得
        '---
        sRes = CStr(IIf(InStr(sRes, StartChar) = 0, sRes, Mid(sRes, InStr(sRes, StartChar))))

        'チェックサムフラグがONの時、チェックサム計算をする
        If ((m_ChkSum = EN_CHKSUM.CHKSUM_ON) AndAlso _
            (fncChkBCC(sRes) = False)) Then
            ' The checksum is tested first, so a damaged frame is reported as ERR_BCC even when
            ' its header would also mismatch.
            iFormat = EN_FMT_CODE.ERR_BCC

            '---
            'フォーマットチェック
            '---
        ElseIf fncChkFormatCode(sRes) = False Then
            iFormat = EN_FMT_CODE.ERR_HEADER

            '---
            'レスポンスチェック
            '---
        ElseIf fncChkResCode(sRes, iRes) = False Then
            ' iRes already holds the parsed code here, even when it is nonzero.
            iFormat = EN_FMT_CODE.ERR_RESPONSE

        Else
            fncRtn = True

        End If

        fncChkRes = fncRtn
    End Function

    ''' <summary>
    ''' Treats the last character as the BCC and XORs positions 2 through Len-1 (body plus ETX),
    ''' which mirrors fncCreateCmd. An empty string makes Asc throw, which shows a message box and
    ''' returns False.
    ''' </summary>
    Private Function fncChkBCC(ByVal sRes As String) As Boolean
        Dim i As Integer
        Dim fncRtn As Boolean
        Dim iBCC As Integer
        Dim iCalc As Integer

        fncRtn = False

        Try
            '-------------
            'チェックサムをビット計算する
            '-------------
            '指定データとcheckSumByteはXor演算を行い、BCCを取得する。

            iBCC = Asc(Right(sRes, 1))

            For i = 2 To Len(sRes) - 1
                iCalc = iCalc Xor Asc(Mid(sRes, i, 1))
            Next

            fncRtn = (iBCC = iCalc)
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)
        End Try

        Return (fncRtn)
    End Function

    ''' <summary>
    ''' Joins the INFO_R template and compares its first 6 characters with the 6 characters after
    ''' STX. The information-response template is used whatever command was sent.
    ''' </summary>
    Private Function fncChkFormatCode(ByVal sRes As String) As Boolean
        Dim i As Integer
        Dim fncRtn As Boolean
        Dim sBuff As String

        sBuff = ""

        fncRtn = False

        Try
            '-------------
            'データの確認
            '-------------
            '  出荷時確認コマンドのフォーマット部を作成
            For i = p_Compoway(p_ActiveCompoway).INFO_R.GetLowerBound(0) To p_Compoway(p_ActiveCompoway).INFO_R.GetUpperBound(0)
                sBuff = sBuff & p_Compoway(p_ActiveCompoway).INFO_R(i)
            Next

            'フォーマットがレスポンスデータと一致するか否かを確認
            sBuff = Mid(sBuff, 1, 6)

            ' Mid starts at position 2 so that the STX at position 1 is skipped.
            fncRtn = (sBuff = Mid(sRes, 2, 6))
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)
        End Try

        Return (fncRtn)
    End Function

    ''' <summary>
    ''' Reads 4 characters from position 12 (STX plus 10 header characters) and parses them as a
    ''' decimal integer, so "0000" gives 0 and True. Non-digit text throws, shows a message box and
    ''' leaves the result False.
    ''' </summary>
    Private Function fncChkResCode(ByVal sRes As String, ByRef iRslt As Integer) As Boolean
        Dim fncrtn As Boolean

        fncrtn = False
        Try
            'レスポンスコード(ASCII 4Byte)を取得し、10進へ変換
            iRslt = CInt(Mid(sRes, 12, 4))

            'レスポンスコードが0(正常)の時、True
            fncrtn = (iRslt = 0)
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)
        End Try

        Return (fncrtn)
    End Function

    ''' <summary>
    ''' A format error takes precedence over iRes. When the format is OK, an iRes of OK or an
    ''' unlisted value yields an empty string.
    ''' </summary>
    Function fncCmdErrMsg(ByVal iFormat As EN_FMT_CODE, ByVal iRes As EN_RES_CODE) As String
        Dim sMsg As String = ""

        Select Case iFormat
            Case EN_FMT_CODE.OK
                Select Case iRes
                    Case EN_RES_CODE.ERR_FINS
                        sMsg = My.Resources.IDS_MSG_COM_RES_ERR_FINS
                    Case EN_RES_CODE.ERR_PARITY
                        sMsg = My.Resources.IDS_MSG_COM_RES_ERR_PARITY
                    Case EN_RES_CODE.ERR_FRAMING
                        sMsg = My.Resources.IDS_MSG_COM_RES_ERR_FRAMING
                    Case EN_RES_CODE.ERR_OVERRAN
                        sMsg = My.Resources.IDS_MSG_COM_RES_ERR_OVERRAN
                    Case EN_RES_CODE.ERR_BCC
                        sMsg = My.Resources.IDS_MSG_COM_RES_ERR_BCC
                    Case EN_RES_CODE.ERR_FORMAT
                        sMsg = My.Resources.IDS_MSG_COM_RES_ERR_FORMAT
                    Case EN_RES_CODE.ERR_SUBADDRESS
                        sMsg = My.Resources.IDS_MSG_COM_RES_ERR_SUBADDRESS
                    Case EN_RES_CODE.ERR_FRAME
                        sMsg = My.Resources.IDS_MSG_COM_RES_ERR_FRAME
                End Select
            Case EN_FMT_CODE.ERR_HEADER
                sMsg = My.Resources.IDS_MSG_COM_FMT_ERR_HEADER
            Case EN_FMT_CODE.ERR_RESPONSE
                sMsg = My.Resources.IDS_MSG_COM_FMT_ERR_RESPONSE
            Case EN_FMT_CODE.ERR_BCC
                sMsg = My.Resources.IDS_MSG_COM_FMT_ERR_BCC
        End Select

        Return sMsg
    End Function

    ''' <summary>
    ''' Extracts the payload between the fixed header and ETX into Data, one byte per character. The
    ''' header width is the summed length of INFO_R elements 0 to 5, and the first STX and first ETX
    ''' in ResBuff bound the frame.
    ''' </summary>
    Public Sub DataFromRsv(ByRef Data() As Byte, ByVal ResBuff As String)
        Dim i As Integer
        Dim StartEndPos(1) As Integer
        Dim DataStartEndPos(1) As Integer
        Dim Client As Integer

        '---
        'STX,ETX検出
        '---
        StartEndPos(0) = InStr(ResBuff, StartChar)
        i = 0
        Do
            ' Client starts at 0, and INFO_R must have at least six elements or indexing throws.
            Client = Client + Len(p_Compoway(p_ActiveCompoway).INFO_R(i))
            i = i + 1
        Loop While i <= 5
        StartEndPos(1) = InStr(ResBuff, EndChar)

        ' Example: STX at position 1 with a header of 14 characters puts the first payload
        ' character at position 16. An ETX at position 30 ends the payload at 29, which gives 14
        ' bytes.
        DataStartEndPos(0) = StartEndPos(0) + Client + 1
        DataStartEndPos(1) = StartEndPos(1) - 1

        ' Upper bound = end minus start, so the array holds end - start + 1 bytes.
        ReDim Data(DataStartEndPos(1) - DataStartEndPos(0))
        For i = Data.GetLowerBound(0) To Data.GetUpperBound(0)
            Data(i) = Asc(Mid(ResBuff, DataStartEndPos(0) + i, 1))
        Next
    End Sub

    ''' <summary>
    ''' Returns the framed information request built from the INFO_S template.
    ''' </summary>
    Function fncGetCmd_DeviceInfo(ByRef Cmd As String) As Boolean
        '------------------
        '計器状態取得
        '------------------
        Dim fncRtn As Boolean

        fncRtn = False

        fncRtn = fncCreateCmd(Cmd, p_Compoway(p_ActiveCompoway).INFO_S, EN_COMMAND.EN_COMMAND_INFO)

        Return (fncRtn)
    End Function

    ''' <summary>
    ''' Decodes the payload from DataFromRsv. The device name is the first Len(INFO_R(6)) bytes and
    ''' the version is the next Len(INFO_R(7)) bytes; both are trimmed and stored in the globals
    ''' p_ActiveName and p_ActiveVarsion. A Data array that is too short throws, shows a message box
    ''' and returns False.
    ''' </summary>
    Function fncGetDeviceInfo(ByVal Data() As Byte, ByRef Did As Byte, ByRef Version As Decimal, ByRef SerialNum As String) As Boolean
        '------------------
        '計器状態確認
        '------------------
        Dim fncRtn As Boolean
        Dim i As Integer
        Dim Client As Integer
        Dim Buff As String

        fncRtn = False

        Try
            Buff = ""

            Client = Len(p_Compoway(p_ActiveCompoway).INFO_R(6))
            'デバイス名(ASCII,Byte単位)を抽出
            For i = 0 To Client - 1
                Buff = Buff + Chr(Data(i))
            Next
            p_ActiveName = Trim(Buff)

            Buff = ""

            ' The For loop below starts at the i left by the name loop. With a name width of 10, i
            ' is 10, so a version width of 4 reads bytes 10 to 13.
            Client = Len(p_Compoway(p_ActiveCompoway).INFO_R(7))
            'Verを抽出
            For i = i To i + Client - 1
                Buff = Buff + Chr(Data(i))
            Next
            p_ActiveVarsion = Trim(Buff)

            ' Did is fixed, and Version and SerialNum get placeholder values; the decoded name and
            ' version reach callers only through the globals.
            Did = C_DEF_DID_COM

            Version = 0
            SerialNum = ""

            fncRtn = True

        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)
        End Try

        Return (fncRtn)
    End Function

    ''' <summary>
    ''' Returns the framed measurement request built from the DEMAND_S template.
    ''' </summary>
    Public Function fncGetCmd_MeasVal(ByRef Cmd As String, ByVal Did As Byte, ByVal Sid As Byte, ByVal NodeNum As Byte) As Boolean
        Dim fncRtn As Boolean

        fncRtn = False

        fncRtn = fncCreateCmd(Cmd, p_Compoway(p_ActiveCompoway).DEMAND_S, EN_COMMAND.EN_COMMAND_INFO)

        Return (fncRtn)
    End Function

    ''' <summary>
    ''' Turns the measurement payload into ChNum channel records. DEMAND_R lengths give the field
    ''' widths: for each channel a skipped field and then a value field, followed by the same pairs
    ''' for demand numbers. Returns ERR_MEAS if any step throws.
    ''' </summary>
    Function fncGetMeasVal(ByVal Data() As Byte, ByRef MeasData() As clsMeasCH) As EN_MEAS_RSLT
        Dim num As Integer
        Dim MeasValue(0) As Double
        Dim DemandValue() As Byte
        Dim Dec As Byte
        Dim ChNum As Byte
        Dim DeviceError As Byte
        Dim Ch As Integer
        Dim start As Integer
        Dim DataEndPos As Integer
        Dim Pos As Integer
        Dim fncRtn As EN_MEAS_RSLT = EN_MEAS_RSLT.ERR_MEAS
        Dim MeasVal() As Integer

        ChNum = p_Compoway(p_ActiveCompoway).ChNum
        ReDim DemandValue(ChNum - 1)
        ReDim MeasVal(ChNum - 1)
        num = 0
        Try
            Dim Buff As String

            Dim n As Integer
            Dim DataLen As Integer
            Dim value As String
            Dim Sid As Byte
            Dim Did As Byte
            Dim retry As Boolean
            Dim Data1 As Byte

            retry = False

            'レスポンスデータMeasDataに格納
            For Pos = Data.GetLowerBound(0) To Data.GetUpperBound(0)
                Buff = Buff & Chr(Data(Pos))
            Next

            'レスポンスデータ格納
            'Compowayデータリンク取得
            start = 1          'まとめ読みなので計器毎の処理ではない

            If start = 0 Then
                fncRtn = EN_MEAS_RSLT.NON_MEAS
                GoTo removeCommnad
            End If

            ' start is fixed at 1 above, so this loop runs once and the demand block is read only
            ' once.
            For n = 0 To (start - 1)
                Did = C_DEF_DID_COM
                Sid = 0

                If C_DEF_DID_COM = Did Then
                    retry = True
                End If

                '各デバイス仕様桁数を抽出
                ChNum = p_Compoway(p_ActiveCompoway).ChNum
                Dec = p_Compoway(p_ActiveCompoway).Dec
                'エラーコードは0
                DeviceError = 0

                For Ch = 0 To ChNum - 1
                    ' For channel Ch, a field of the width of DEMAND_R(6+2Ch) is skipped and then
                    ' DEMAND_R(7+2Ch) characters are read. With ChNum = 2, value pairs use indices
                    ' 6 to 9 and demand pairs use 10 to 13.
                    DataLen = Len(p_Compoway(p_ActiveCompoway).DEMAND_R(5 + 2 * Ch + 1))
                    DataEndPos = DataEndPos + DataLen
                    DataLen = Len(p_Compoway(p_ActiveCompoway).DEMAND_R(5 + 2 * Ch + 2))

                    'データを抽出
                    'フロートかバイナリかで変換方法違う

                    value = Mid(Buff, DataEndPos + 1, DataLen)
                    ' These two hex patterns are stored as 32768 instead of being decoded.
                    If ((value = "7FFFFFFE") Or (value = "7FFFFFFF")) Then
                        MeasValue(0) = 32768
                    Else
                        Select Case p_Compoway(p_ActiveCompoway).Format
                            Case 0
                                MeasValue(0) = fncASCIItoFloat(value)
                            Case Else
                                MeasValue(0) = fncASCIItoFloat(value)
                        End Select
                    End If

                    ' The value is scaled by 10^Dec and rounded into an Integer: 12.34 with Dec =
                    ' 1 becomes 123.
                    MeasVal(Ch) = MeasValue(0) * (10 ^ Dec)

                    DataEndPos = DataEndPos + DataLen
                Next

                'チャンネル分の子機Noを抽出
                For Ch = 0 To ChNum - 1
                    ' The demand pairs start after all the value pairs, at
                    ' DEMAND_R(6+2*ChNum+2Ch).
                    DataLen = Len(p_Compoway(p_ActiveCompoway).DEMAND_R(5 + 2 * ChNum + 2 * Ch + 1))
                    DataEndPos = DataEndPos + DataLen
                    DataLen = Len(p_Compoway(p_ActiveCompoway).DEMAND_R(5 + 2 * ChNum + 2 * Ch + 2))

                    ' The text is parsed as decimal into a Byte. Values above 255 or non-digit
                    ' text throw, so the result is ERR_MEAS.
                    DemandValue(Ch) = CInt(Mid(Buff, DataEndPos + 1, DataLen))
                    DataEndPos = DataEndPos + DataLen
                Next
                'ワークにデータを設定
                Data1 = 0

                ' num is 0 on the single pass, so records 0 to ChNum-1 are written. Data1 is 0, so
                ' fncGetRSSINo receives 0 and RSSI becomes 0.
                Pos = num
                num = num + ChNum

                For Ch = 0 To ChNum - 1

                    ' MeasData must already hold ChNum records, each with a Demand array of at
                    ' least ChNum elements, or the catch returns ERR_MEAS.
                    With MeasData(Pos + Ch)
                        .Did = Did
                        .Sid = Sid
                        .MeasKind = Ch
                        .Demand(Ch) = DemandValue(Ch)
                        .Dcml = Dec

                        'デバイスのエラー情報を入力
                        .DeviceErr = DeviceError

                        .MeasVal = MeasVal(Ch)
                        'RSSIの概算
                        .RSSI = fncGetRSSINo(Data1)
                    End With

                Next

            Next

            ' OK is set only after every channel has been stored.
            fncRtn = EN_MEAS_RSLT.OK

        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.ToString)
        End Try

        Return (fncRtn)

removeCommnad:

        Return (fncRtn)
    End Function

    ''' <summary>
    ''' Computes comp = Data - 255 and buckets it into 5..0. For example, 255 gives 0 and 5, 200
    ''' gives -55 and 4, 165 gives -90 and 1, and 0 gives -255 and 0.
    ''' </summary>
    Private Function fncGetRSSINo(ByVal Data As Byte) As Byte
        Dim comp As Integer
        Dim RSSINo As Byte

        comp = ((255 - Data) * -1)
        Select Case comp
            Case -50 To 0
                RSSINo = 5
            Case -75 To -51
                RSSINo = 4
            Case -80 To -76
                RSSINo = 3
            Case -89 To -81
                RSSINo = 2
            Case -254 To -90
                RSSINo = 1
            Case Else
                RSSINo = 0
        End Select

        Return (RSSINo)
    End Function

    ''' <summary>
    ''' Writes the IEEE single as 8 hex digits with the most significant byte first; on a
    ''' little-endian machine the bytes are reversed. For example, 1.0 gives "3F800000".
    ''' </summary>
    Function fncFloatToASCII(ByVal Data As Single) As String
        Dim bytes() As Byte
        Dim Buff As String

        Buff = ""

        bytes = BitConverter.GetBytes(Data)
        Try
            If BitConverter.IsLittleEndian Then Array.Reverse(bytes)
            For Each b As Byte In bytes
                Buff = Buff & b.ToString("X2")
            Next
        Catch ex As Exception

        End Try
        Return (Buff)
    End Function

    ''' <summary>
    ''' Inverse of fncFloatToASCII. The hex byte pairs are stored in reverse order, so on a
    ''' little-endian machine "3F800000" decodes to 1.0.
    ''' </summary>
    Function fncASCIItoFloat(ByVal Data As String) As Single
        Dim bytes() As Byte
        Dim Buff As String

        Buff = ""
        ReDim bytes(3)
        Try
            ' Short input is padded with zeros on the right and long input is cut to 8 characters,
            ' so "3F80" is read as "3F800000".
            Data = Mid(Data + "00000000", 1, 8)
            bytes(0) = CInt("&H" + Mid(Data, 7, 2))
            bytes(1) = CInt("&H" + Mid(Data, 5, 2))
            bytes(2) = CInt("&H" + Mid(Data, 3, 2))
            bytes(3) = CInt("&H" + Mid(Data, 1, 2))
            Buff = BitConverter.ToSingle(bytes, 0)
        Catch ex As Exception

        End Try
        Return (Buff)
    End Function
End Class
