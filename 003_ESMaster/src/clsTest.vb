' Produces measurement data without real hardware. fncGetMeasVal fills one entry per channel with
' a random value, fixed IDs, zero alarms and a fixed RSSI level. fncGetRSSINo maps a raw RSSI byte
' to a level from 0 to 5. The start text and terminator are constants exposed read-only. Set CHNum
' before calling fncGetMeasVal, because it decides how many MeasData entries are written.
Option Explicit On

Public Class clsTest

    ''スタート文字列
    Const DEF_START_CHAR As String = ""
    ''終端文字列
    Const DEF_END_CHAR As String = vbNewLine
    ''測定データ数
    Const DEF_MEASNUM_MAX As Byte = &H5
    ''無線モジュールからのアラーム情報(3〜0)
    Const DEF_ALARM_NUM As Byte = &H4

#Region "サーバ処理用"

    Const DEF_TEST_DID As Byte = 255

#End Region

    ''擬似乱数最大値
    Const DEF_RAND_MAX As Long = 5000

    ''------------------------------------------------------------------------------------------------
    ''チェックサム有無Enum
    ''------------------------------------------------------------------------------------------------
    Enum EN_CHKSUM
        CHKSUM_OFF
        CHKSUM_ON
    End Enum

    Enum EN_FMT_CODE

        ''データフォーマットエラーコード
        OK = &H0&

    End Enum

    Enum EN_RES_CODE

        ''返信コード
        OK = &H0&

    End Enum

    ''' <summary>
    ''' fncGetMeasVal returns OK when every entry was filled and ERR_MEAS when filling failed.
    ''' </summary>
    Enum EN_MEAS_RSLT
        OK = &H0&
        NON_MEAS = &H1&
        ERR_MEAS = &H2&
        ERR_HARD = &H3&
    End Enum

    Private m_ChkSum As EN_CHKSUM
    Private m_CHNum As Integer

    Private m_Msg As String

    ''------------------------------------------------------------------------------------------------
    ''コンストラクタ
    ''------------------------------------------------------------------------------------------------
    Public Sub New(Optional ByVal chkSum As EN_CHKSUM = clsTest.EN_CHKSUM.CHKSUM_OFF)
        Me.ChkSum = chkSum
    End Sub

    ''------------------------------------------------------------------------------------------------
    ''プロパティ
    ''------------------------------------------------------------------------------------------------
    ''スタート文字
    Public ReadOnly Property StartChar() As String
        Get
            Return DEF_START_CHAR
        End Get
    End Property

    ''終端文字
    Public ReadOnly Property EndChar() As String
        Get
            Return DEF_END_CHAR
        End Get
    End Property


    ''チェックサム有無
    Public Property ChkSum() As Integer
        Get
            Return m_ChkSum
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is accepted and cast to EN_CHKSUM without a range check, and the getter
            ' returns it as Integer.
            m_ChkSum = CType(value, EN_CHKSUM)
        End Set
    End Property

    ''チャンネル数(1〜A)
    Public Property CHNum() As Integer
        Get
            ' This sets how many entries fncGetMeasVal writes, so it must be set before that call.
            Return m_CHNum
        End Get
        Set(ByVal value As Integer)
            m_CHNum = DirectCast(value, Integer)
        End Set
    End Property

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncChkRes
    ''機能   正常応答かエラー応答かと応答コードを返す
    ''------------------------------------------------------------------------------------------------
    Public Function fncChkRes(ByVal sRes As String, _
                                              ByRef iFormat As Integer, _
                                              ByRef iRes As Integer) As Boolean

        Dim bRes As Boolean

        ''初期化
        iFormat = 0
        iRes = 0

        bRes = True

        Return bRes

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncCmdErrMsg
    ''機能   エラーの応答コードをエラーメッセージに変換
    ''------------------------------------------------------------------------------------------------
    Public Function fncCmdErrMsg(ByVal iFormat As EN_FMT_CODE, _
                                 ByVal iRes As EN_RES_CODE) As String

        Dim sMsg As String

        sMsg = ""

        Return sMsg

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 DataFromRsv
    ''機能   返信の内容をデータに入れる
    ''------------------------------------------------------------------------------------------------
    Public Sub DataFromRsv(ByRef Data() As Byte, ByVal ResBuff As String)

    End Sub

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetCmd_DeviceInfo
    ''機能   デバイス情報取得コマンドを生成する
    ''------------------------------------------------------------------------------------------------
    Public Function fncGetCmd_DeviceInfo(ByRef Cmd As String) As Boolean

        Dim bRes As Boolean

        bRes = True

        Return bRes

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetDeviceInfo
    ''機能   デバイス情報取得コマンドから情報を取得
    ''------------------------------------------------------------------------------------------------
    Public Function fncGetDeviceInfo(ByVal Data() As Byte, _
                                                       ByRef Did As Byte, _
                                                       ByRef Version As Decimal, _
                                                       ByRef SerialNum As String) As Boolean

        Dim bRes As Boolean
        Dim ChkSum As String

        ''初期化
        ChkSum = ""
        bRes = False

        ''初期化
        Did = 255
        bRes = True
        Version = 0
        SerialNum = ""

        Return bRes

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetCmd_ChildNum
    ''機能   子ノード数取得コマンドを生成する
    ''------------------------------------------------------------------------------------------------
    Public Function fncGetCmd_ChildNum(ByRef Cmd As String) As Boolean

        Dim bRes As Boolean

        bRes = True

        Return bRes

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetChildNum
    ''機能   子ノード数取得コマンドから情報を取得
    ''------------------------------------------------------------------------------------------------
    Public Function fncGetChildNum(ByVal Data() As Byte, _
                                                 ByRef ChildNum As Byte) As Boolean

        Dim bRes As Boolean

        bRes = True

        Return bRes

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetCmd_ChildInfo
    ''機能   子ノード情報取得コマンドを生成する
    ''------------------------------------------------------------------------------------------------
    Public Function fncGetCmd_ChildInfo(ByRef Cmd As String, _
                                                          ByVal NodeNo As Byte) As Boolean

        Dim bRes As Boolean

        bRes = True

        Return bRes

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetChildInfo
    ''機能   子ノード情報取得コマンドから情報を取得
    ''------------------------------------------------------------------------------------------------
    Public Function fncGetChildInfo(ByVal Data() As Byte, _
                                                     ByRef MacAdrs As ULong, _
                                                     ByRef Did As Byte, _
                                                     ByRef Sid As Byte) As Boolean
        Dim bRes As Boolean

        bRes = True

        Return bRes

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetCmd_MeasVal
    ''機能   測定データ取得コマンドを生成する
    ''------------------------------------------------------------------------------------------------
    Public Function fncGetCmd_MeasVal(ByRef Cmd As String, _
                                                         ByVal Did As Byte, _
                                                         ByVal Sid As Byte, _
                                                         ByVal NodeNum As Byte) As Boolean

        Dim bRes As Boolean

        bRes = True

        Return bRes

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetMeasVal
    ''機能   測定データ取得コマンドから情報を取得
    ''------------------------------------------------------------------------------------------------
    Public Function fncGetMeasVal(ByVal Data() As Byte, _
                                                          ByRef MeasData() As clsMeasCH) As EN_MEAS_RSLT

        ' Declared with 4 entries, then re-dimensioned below to DEF_ALARM_NUM entries, which is
        ' also 4.
        Dim DevErrData(3) As Byte      ''デバイスエラーデータ
        Dim EndNo As Integer           ''データ終了（測定長さ+1)
        Dim Dcml As Byte                     ''小数店位置
        Dim DeviceErr As Byte          ''デバイスエラー
        Dim ChNum As Integer           ''チャンネル数(1〜A)
        Dim StartNo As Integer            ''測定データスタートNo
        Dim MeasKind As Byte              ''測データ種類（0)固定
        Dim i As Integer
        Dim j As Integer
        Dim Did As Byte                  ''デバイスID
        Dim Sid As Byte                    ''センサーID
        Dim reDummy As Integer       '' 擬似乱数ダミー (最大5000)
        Dim dataIPA As Integer()      '' 擬似空間IPA
        Dim RSV_data As Byte

        Dim sData As String = ""
        ' The result starts as ERR_MEAS, so an exception anywhere before the end returns that
        ' value.
        Dim Rslt As EN_MEAS_RSLT = EN_MEAS_RSLT.ERR_MEAS

        ReDim DevErrData(DEF_ALARM_NUM - 1)
        EndNo = 0

        Try

            ' Every entry gets device ID 255 and sensor ID 0 whatever Data holds. Alarms, decimal
            ' position and device error are all 0.
            Did = &HFF                   ''255(FF)固定
            Sid = &H0                     ''(固定）
            For i = 0 To DEF_ALARM_NUM - 1
                DevErrData(i) = &H0             '' アラーム(3〜0)を0固定
            Next i
            ChNum = Me.CHNum
            Dcml = &H0                      ''（少数点の桁、）０固定
            DeviceErr = &H0                 ''デバイスエラー (0)固定
            reDummy = 0

            ''擬似乱数生成
            Dim IA As System.Random = New Random()
            ' There is one random value per channel, and Next(0, DEF_RAND_MAX + 1) gives 0 to 5000
            ' inclusive. CHNum 0 gives an empty array, and the call returns OK with nothing
            ' written. A negative CHNum makes this ReDim throw, and the call returns ERR_MEAS.
            ReDim dataIPA(ChNum - 1)

            ''擬似乱数セット
            For i = 0 To ChNum - 1

                ''擬似乱数を生成する
                dataIPA(i) = IA.Next(0, DEF_RAND_MAX + 1)
            Next

            ' With the raw byte fixed at 0, fncGetRSSINo computes -255, which falls to its Case
            ' Else, so every entry reports RSSI level 0.
            RSV_data = 0    ''センサ無線モジュールからのRSSI情報を固定値0 とする
            ''測定データに反映
            StartNo = EndNo                                                         ''データスタートNo
            ' StartNo is always 0 here, so entries are written from MeasData(0) to MeasData(CHNum
            ' - 1). MeasData must already hold that many non-Nothing clsMeasCH objects, each with
            ' an Alarm array of at least 4 entries.
            EndNo = EndNo + ChNum                                      ''データエンドNo

            ''測定データをセットする
            For i = 0 To ChNum - 1

                With MeasData(StartNo + i)
                    .Did = Did                                                                 ''デバイスID
                    .Sid = Sid                                                                   ''センサーID
                    ' MeasKind is set to the channel index 0, 1, 2 and so on.
                    .MeasKind = i                                                            ''測定データの種類
                    For j = 0 To DEF_ALARM_NUM - 1
                        .Alarm(j) = DevErrData(j)                             ''アラームの状態
                    Next j
                    .Dcml = Dcml                                                             ''小数点位置
                    .DeviceErr = DeviceErr                                         ''デバイスエラー
                    .MeasVal = dataIPA(i)                                            ''測定データ
                    .RSSI = fncGetRSSINo(RSV_data)     ''センサ無線モジュールからのRSSI
                End With

            Next i

            Rslt = EN_MEAS_RSLT.OK

        Catch ex As Exception

            ' Any failure, such as MeasData being too short, shows a message box and returns
            ' ERR_MEAS. Entries written before the failure keep their new values.
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)

        End Try

        Return Rslt

    End Function

    ''------------------------------------------------------------------------------------------------
    ''関数名 fncGetRSSINo
    ''機能   RSSIレベルNo取得
    ''------------------------------------------------------------------------------------------------
    Private Function fncGetRSSINo(ByVal Data As Byte) As Byte

        Dim RSSINo As Byte
        Dim RSSI As Integer

        ' The byte becomes a negative dBm value, -(0xFF - Data). For example, Data 200 gives -55
        ' (level 4), Data 255 gives 0 (level 5) and Data 1 gives -254 (level 1).
        RSSI = -1 * (&HFF - Data)           ''-(0x0000 0001 〜 0x0000 00FE)

        ' The ranges do not overlap and together cover -254 to 0, and a higher level means a
        ' stronger signal.
        Select Case RSSI
            Case -50 To 0                           ''-0dBmから-50dBm
                RSSINo = &H5&
            Case -75 To -51                        ''-51dBmから-75dBm
                RSSINo = &H4&
            Case -80 To -76                        ''-76dBmから-80dBm
                RSSINo = &H3&
            Case -89 To -81                        ''-81dBmから-89dBm
                RSSINo = &H2&
            Case -254 To -90                      ''-90dBmから-254dBm
                RSSINo = &H1&
            ' A Byte input keeps RSSI between -255 and 0, so only Data 0 (-255) reaches this
            ' branch.
            Case Else                                    ''圏外（受信レベルが規定の電界強度に満たない）
                RSSINo = &H0&
        End Select

        Return RSSINo

    End Function

End Class
