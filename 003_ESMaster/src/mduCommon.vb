' Runs the application's startup and shutdown steps and holds the shared readers and writers for
' its settings and ini files. fncAppInit works in a fixed order: it reads the command line, then
' the settings, then applies the language, then loads the ini tables (device types, COM settings,
' Compoway models), and last builds the measurement object and the TCP server. fncAppExit stops
' the server, closes the device ports and saves the server port. The ini readers fill module-wide
' arrays (p_Type, p_Device_Tmp, p_Compoway), which the lookup functions later search by DID or by
' the active Compoway index. SetNetworkInfo, subSetDeviceName and CreateMeasure then turn the
' connected devices into named networks and a flat list of numbered measurement channels.
Option Explicit On
Option Infer On

Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices

Module mduCommon
    ''' <summary>
    ''' File names are resolved either next to the executable or under the per-user application-data
    ''' folder. Sections inside the numbered ini files are zero-padded indexes such as "000" and
    ''' "001".
    ''' </summary>
    Private Const C_XML_TYPE As String = "Type.xml"
    Private Const C_INI_TYPE As String = "Type.ini"
    Private Const C_XML_COMSETTING As String = "ComSettings.xml"
    Private Const C_INI_COMSETTING As String = "ComSettings.ini"
    Private Const C_WCI_CONNECTINGINFO As String = "ConnectingInfo.wci"
    Private Const C_XML_COMPOWAY As String = "Compoway.xml"
    Private Const C_INI_COMPOWAY As String = "Compoway.ini"

    Private Const C_INI_SEC_ES As String = "ES"

    ''' <summary>
    ''' fncGetSettings falls back to these values when the config file is missing, or per setting
    ''' when the stored value is not numeric or not a valid address.
    ''' </summary>
    Private Const C_DEF_SEVER_PORT As Integer = 9023
    Private Const C_DEF_TIMEOUT As Integer = 500
    Private Const C_DEF_TIMEOUT_RECSTOP As Integer = 120000
    Private Const C_DEF_RETRY As Integer = 1
    Private Const C_DEF_IPADDRESS = "192.168.0.10"

    ''' <summary>
    ''' Folder names used to build paths. C_FOLDER_ESM under application data holds the per-user
    ''' copy of the COM settings file. C_FOLDER_TMP, next to the executable, receives the
    ''' connecting-info file.
    ''' </summary>
    Public Const C_FOLDER_OMRON As String = "OMRON"
    Private Const C_FOLDER_WIPES As String = "WaveInsES"
    Private Const C_FILE_WIP_LANGUAGE As String = "Language.ini"

    Public Const C_FOLDER_ESM As String = "ESM"
    Private Const C_FOLDER_TMP As String = "tmp"

    ''' <summary>
    ''' fncGetTypeData reads these keys from each numbered section of Type.ini. OptionName holds an
    ''' "@"-separated list.
    ''' </summary>
    Private Const C_INI_TYPE_KEY_DID As String = "Did"
    Private Const C_INI_TYPE_KEY_NAME As String = "Name"
    Private Const C_INI_TYPE_KEY_CHNUM As String = "CHNum"
    Private Const C_INI_TYPE_KEY_CHILDNODE As String = "ChildNode"
    Private Const C_INI_TYPE_KEY_OPTIONNAME As String = "OptionName"

    ''' <summary>
    ''' The COM settings reader, its writer and fncSetConnectingInfo all use these keys, so both
    ''' files share one layout. subSetDeviceName also strips the COM key text from port names.
    ''' </summary>
    Private Const C_INI_COM_KEY_COMFORMAT As String = "Format"
    Private Const C_INI_COM_KEY_PROTOCOL As String = "Protocol"
    Private Const C_INI_COM_KEY_IPADDRESS As String = "IPAddress"
    Private Const C_INI_COM_KEY_IPPORT As String = "IPPort"
    Private Const C_INI_COM_KEY_USBPORT As String = "USBPort"
    Private Const C_INI_COM_KEY_CHNUM As String = "CHNum"
    Private Const C_INI_COM_KEY_COM As String = "COM"

    ''' <summary>
    ''' Compoway.ini layout: the MODEL section's NAME key lists model names separated by commas.
    ''' Each model name is itself a section that carries the remaining keys, whose values are
    ''' comma-separated lists too.
    ''' </summary>
    Private Const C_INI_COMPOWAY_SEC_MODEL As String = "MODEL"
    Private Const C_INI_COMPOWAY_KEY_NAME As String = "NAME"
    Private Const C_INI_COMPOWAY_KEY_CHNUM As String = "CHNUM"
    Private Const C_INI_COMPOWAY_KEY_DECIMAL As String = "DECIMAL"
    Private Const C_INI_COMPOWAY_KEY_FORMAT As String = "FORMAT"
    Private Const C_INI_COMPOWAY_KEY_INFO_S As String = "INFO_S"
    Private Const C_INI_COMPOWAY_KEY_INFO_R As String = "INFO_R"
    Private Const C_INI_COMPOWAY_KEY_DEMAND_S As String = "DEMAND_S"
    Private Const C_INI_COMPOWAY_KEY_DEMAND_R As String = "DEMAND_R"
    Private Const C_INI_COMPOWAY_KEY_OPTIONNAME As String = "OPTIONNAME"

    ''' <summary>
    ''' ANSI entry point, so section, key, value and path are marshalled as single-byte strings.
    ''' PutIni ignores the return value.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "Kernel32.dll" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' With a null key the API returns the key names of the section, and with a null section it
    ''' returns the section names. GetIni relies on this to test whether a section exists.
    ''' </summary>
    <DllImport("Kernel32.dll", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function GetPrivateProfileString(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, _
                                            <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
                                            <MarshalAs(UnmanagedType.LPTStr)> ByVal lpDefault As String, _
                                            <MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As System.Text.StringBuilder, _
                                            ByVal nSize As UInt32, _
                                            <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    End Function

    Public Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Integer

    ''' <summary>
    ''' Integer.MaxValue means no valid /PORT option was given. subGetCmndLine replaces it and
    ''' fncGetSettings tests for it, so the command line must be parsed before the settings are
    ''' read.
    ''' </summary>
    Private m_PortNo As Integer = Integer.MaxValue

    ''' <summary>
    ''' Standard Win32 process priority class values, for use with SetPriorityClass.
    ''' </summary>
    Public Const IDLE_PRIORITY_CLASS As Integer = &H40
    Public Const BELOW_NORMAL_PRIORITY_CLASS As Integer = &H4000
    Public Const NORMAL_PRIORITY_CLASS As Integer = &H20
    Public Const ABOVE_NORMAL_PRIORITY_CLASS As Integer = &H8000
    Public Const HIGH_PRIORITY_CLASS As Integer = &H80
    Public Const REALTIME_PRIORITY_CLASS As Integer = &H100

    ''' <summary>
    ''' GetCurrentProcess returns a pseudo-handle for the current process, which fits the Integer
    ''' handle type used here.
    ''' </summary>
    Public Declare Function SetPriorityClass Lib "kernel32" (ByVal hProcess As Integer, ByVal dwPriorityClass As Integer) As Integer
    Public Declare Function GetCurrentProcess Lib "kernel32" () As Integer

    Public Declare Auto Function SetForegroundWindow Lib "USER32.DLL" (ByVal hWnd As System.IntPtr) As Boolean

#Region "アプリケーション"

    ''' <summary>
    ''' アプリケーション初期化
    ''' </summary>
    ''' <returns>True:成功、False:失敗</returns>
    Public Function fncAppInit() As Boolean
        ' Retc collects only the settings and ini-table results. A failure to start the TCP server
        ' shows a message but does not change the return value. fncGetSettings must run before
        ' subSetLanguage because it sets p_Language.
        Dim Retc As Boolean = False
        ' The command object is built from p_Measure and handed to the server, so the measurement
        ' object must exist before the server is created.
        Dim WIPCom As clsWIPCom

        'コマンドライン引数を取得
        subGetCmndLine()

        '変数初期化
        subInitVariable()

        '設定情報取得
        Retc = fncGetSettings()

        '言語選択
        subSetLanguage(p_Language)

        '初期値取得
        Retc = Retc And fncGetInitData()

        '計測クラス生成
        p_Measure = New clsMeasure(0, 1000, p_TimeOut)

        'WIPコマンドクラスを生成
        WIPCom = New clsWIPCom(p_Measure)

        'TCPサーバインスタンスを常駐
        p_Server = New clsTCPServer(WIPCom, p_ServerPort)
        If p_Server.StartSever() = False Then
            MsgBox(My.Resources.IDS_MSG_ERR_SERVER, MsgBoxStyle.Exclamation Or vbOKOnly)
        Else
            ' p_ServerPortString is assigned only when the server started, so after a failed start
            ' it keeps its previous value.
            p_ServerPortString = p_ServerPort
        End If

        Return RetC

    End Function

    ''' <summary>
    ''' 変数初期化
    ''' </summary>
    Private Sub subInitVariable()
        ' Reset on each init so the closing flag and the device count start clean before any
        ' device is connected.
        p_blnClosing = False
        p_DeviceCnt = 0
    End Sub
    ''' <summary>
    ''' アプリケーション終了処理
    ''' </summary>
    ''' <returns>True:成功、False:失敗</returns>
    Public Function fncAppExit() As Boolean
        Dim RetC As Boolean = False
        Dim iRtn As Integer

        'サーバースレッドを停止
        If p_Server IsNot Nothing Then
            ' The server is stopped first so that no command arrives while the device ports are
            ' being closed.
            p_Server.StopServer()
        End If

        '取得中スレッドを終了
        If p_DeviceCnt > 0 Then
            '全デバイスのポートを閉じる
            For iRtn = LBound(p_Device) To UBound(p_Device)
                ' Each element of p_Device is closed. The loop runs only when p_DeviceCnt is
                ' positive, so p_Device is expected to be filled whenever the count is nonzero.
                p_Device(iRtn).PortClose()
            Next
        End If

        '設定内容保存
        subSetSettings()

        Return RetC

    End Function
    ''' <summary>
    ''' 起動オプション取得
    ''' </summary>
    Public Sub subGetCmndLine()
        ' The whole command line is compared without regard to case. Exactly /FULL or /TEST
        ' selects that mode; anything else gives NORMAL, and a /PORT prefix may also set m_PortNo.
        Dim CmndEx As String
        Dim NewMsg As String
        CmndEx = Command()
        Select Case UCase(CmndEx)
            Case "/FULL"
                p_CmndMode = mduDefine.EN_CMNDMODE.FULL
            Case "/TEST"
                p_CmndMode = mduDefine.EN_CMNDMODE.TEST
            Case Else
                p_CmndMode = mduDefine.EN_CMNDMODE.NORMAL

                '/PORT:****
                If Left(UCase(CmndEx), "/PORT".Length) = "/PORT" Then
                    Try
                        ' Takes everything after the first colon. Example: "/PORT:8080" has its
                        ' colon at index 5, so Mid starts at character 7 and takes 10-6=4
                        ' characters, giving "8080". Without a colon IndexOf gives -1, Mid starts
                        ' at 1 and returns the whole text, which then fails to parse.
                        NewMsg = Mid(CmndEx, CmndEx.IndexOf(":") + 2, CmndEx.Length - (CmndEx.IndexOf(":") + 1))
                        Dim iRtn As Integer = Integer.Parse(NewMsg)
                        ' A value outside 0 to 65535 leaves m_PortNo at its sentinel, so
                        ' fncGetSettings falls back to the stored port.
                        If CInt(NewMsg) >= 0 And CInt(NewMsg) <= 65535 Then
                            m_PortNo = CInt(NewMsg)
                        Else
                            MsgBox(My.Resources.IDS_MSG_ERR_SERVER, MsgBoxStyle.Exclamation Or vbOKOnly)
                        End If
                    Catch ex As Exception
                        ' Non-numeric text makes Integer.Parse throw and lands here, again leaving
                        ' m_PortNo unchanged.
                        MsgBox(My.Resources.IDS_MSG_ERR_SERVER, MsgBoxStyle.Exclamation Or vbOKOnly)
                    End Try
                End If
        End Select

    End Sub
    ''' <summary>
    ''' 使用言語設定
    ''' </summary>
    ''' <param name="Language">使用言語</param>
    Public Sub subSetLanguage(ByVal Language As mduDefine.EN_LANGUAGE)
        Dim CultureName As String
        Dim FontName As String
        Dim FontSize As Integer
        Dim FontGdiChar As Byte

        ' Picks the UI culture and the GDI character-set byte for the language; the font size is 9
        ' in every branch. An empty culture name selects the invariant culture, so the neutral
        ' resources are used, which the code treats as Japanese.
        If Language = mduDefine.EN_LANGUAGE.ENG Then
            '英語
            CultureName = "en"
            FontSize = 9
            FontGdiChar = 0

        ElseIf Language = mduDefine.EN_LANGUAGE.ZH_CHS Then
            '中国語--簡体字
            CultureName = "zh-CHS"
            FontSize = 9
            FontGdiChar = 134

        Else
            '日本語
            CultureName = ""
            FontSize = 9
            FontGdiChar = 128

        End If

        ' The culture changes before FONT_NAME is read, so the font name comes from the resources
        ' of the selected language.
        My.Application.ChangeUICulture(CultureName)

        '表示フォント名を格納する
        FontName = My.Resources.FONT_NAME

        p_FontName = FontName
        p_FontSize = FontSize
        p_FontGdiChar = FontGdiChar
    End Sub
    ''' <summary>
    ''' 使用言語取得
    ''' </summary>
    ''' <returns>使用言語</returns>
    Public Function fncGetLanguage() As mduDefine.EN_LANGUAGE
        ' The language comes first from marker files next to the executable, checked in the order
        ' JA, EN, ZH-CHS, so the first one present wins. With no marker file it reads SelectLang
        ' from a language ini under the roaming application-data folder; otherwise it stays
        ' Japanese.
        Dim IniPath As String
        Dim RtCd As String
        Dim Language As mduDefine.EN_LANGUAGE
        Dim AppDir As String
        Dim wipPath As String
        Dim wipIniFile As String
        Dim wipSec As String
        Dim wipKey As String
        Dim wipStrBuff As String

        '実行ファイルパスを取得
        AppDir = AppDomain.CurrentDomain.BaseDirectory
        '初期値日本語
        Language = mduDefine.EN_LANGUAGE.JPN

        '実行ファイル格納フォルダにLanguageファイルが存在するか調査
        If IO.File.Exists(Path.Combine(AppDir, "LANG_JA")) = True Then
            Language = mduDefine.EN_LANGUAGE.JPN
        ElseIf IO.File.Exists(Path.Combine(AppDir, "LANG_EN")) = True Then
            Language = mduDefine.EN_LANGUAGE.ENG
        ElseIf IO.File.Exists(Path.Combine(AppDir, "LANG_ZH-CHS")) = True Then
            Language = mduDefine.EN_LANGUAGE.ZH_CHS
        Else
            'Language ファイルがない場合waveのINIを拝見
            'アプリケーションデータフォルダパス取得
            wipPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            ' Dir$ returns an empty string when the file is absent, and then the ini read is
            ' skipped.
            wipIniFile = wipPath & "\" & C_FOLDER_OMRON & "\" & C_FOLDER_WIPES & "\" & C_FILE_WIP_LANGUAGE

            If Dir$(wipIniFile) <> "" Then

                wipSec = "Language"
                wipKey = "SelectLang"
                wipStrBuff = GetIni(wipIniFile, wipSec, wipKey)
                '4.0追加対応 Englishへの対応　2022/06/15 start
                'Languageに応じたメッセージに変更する
                Select Case wipStrBuff
                    ' "1" selects English and "2" Simplified Chinese. Any other value, including a
                    ' missing key (GetIni returns an empty string), keeps Japanese.
                    Case "1"
                        Language = mduDefine.EN_LANGUAGE.ENG
                    Case "2"
                        Language = mduDefine.EN_LANGUAGE.ZH_CHS
                End Select
                '4.0追加対応 Englishへの対応　2022/06/15 end
            End If
        End If

        Return Language

    End Function
    ''' <summary>
    ''' 設定ファイル読み込み処理
    ''' </summary>
    ''' <returns>True:成功、False:失敗</returns>
    Public Function fncGetSettings() As Boolean
        ' Sets p_Language first, then reads the application settings only if the .exe.config file
        ' exists next to the executable. Returns True only in that case, even when some values
        ' fell back to defaults.
        Dim RetC As Boolean = False
        Dim IniPath As String
        Dim tmpIpAddress As Net.IPAddress


        '常駐言語読み込み処理
        p_Language = fncGetLanguage()

        IniPath = My.Application.Info.DirectoryPath & "\" & Application.ProductName & ".exe.config"
        If System.IO.File.Exists(IniPath) Then    '設定ファイル確認
            '設定ファイル再読込
            My.Settings.Reload()


            'サーバーポート番号
            If m_PortNo = Integer.MaxValue Then

                ' Reached only when no /PORT override was given. A non-numeric stored port falls
                ' back to the default.
                If Not IsNumeric(My.Settings.SeverPort) Then
                    p_ServerPort = C_DEF_SEVER_PORT
                Else
                    p_ServerPort = My.Settings.SeverPort
                End If
            Else

                ' The command-line port overrides the saved one. subSetSettings later writes it
                ' into the settings on exit, so it persists.
                p_ServerPort = m_PortNo

            End If


            '待ち時間
            If Not IsNumeric(My.Settings.TimeOut) Then
                p_TimeOut = C_DEF_TIMEOUT
            Else
                p_TimeOut = My.Settings.TimeOut
            End If
            '録画待ち時間
            If Not IsNumeric(My.Settings.recStopTimeout) Then
                p_TimeOut_RecStop = C_DEF_TIMEOUT_RECSTOP
            Else
                p_TimeOut_RecStop = My.Settings.recStopTimeout
            End If
            '再試行回数
            If Not IsNumeric(My.Settings.Retry) Then
                p_Retry = C_DEF_RETRY
            Else
                p_Retry = My.Settings.Retry
            End If
            'IPアドレス
            tmpIpAddress = New Net.IPAddress(0)
            ' TryParse accepts any text that forms a valid IP address; otherwise the default
            ' address is stored.
            If Not Net.IPAddress.TryParse(My.Settings.IPAddress, tmpIpAddress) Then
                p_IPAddress = C_DEF_IPADDRESS
            Else
                p_IPAddress = My.Settings.IPAddress
            End If

            RetC = True

        Else
            ''初期値使用
            p_ServerPort = C_DEF_SEVER_PORT
            ' In this branch every value takes its default, including the server port, so a /PORT
            ' option is not applied when the config file is missing.
            p_TimeOut = C_DEF_TIMEOUT
            p_TimeOut_RecStop = C_DEF_TIMEOUT_RECSTOP
            p_Retry = C_DEF_RETRY
            p_IPAddress = C_DEF_IPADDRESS

        End If

        Return RetC

    End Function
    ''' <summary>
    ''' 設定内容保存処理
    ''' </summary>
    Public Sub subSetSettings()
        Dim IniPath As String

        ' Saves only the server port, and only when the config file exists, so a missing config
        ' file is not recreated here.
        IniPath = My.Application.Info.DirectoryPath & "\" & Application.ProductName & ".exe.config"

        If System.IO.File.Exists(IniPath) Then    '設定ファイル確認

            'サーバーポート番号
            My.Settings.SeverPort = p_ServerPort
            My.Settings.Save()

        End If

    End Sub
    ''' <summary>
    ''' 初期値取得
    ''' </summary>
    Public Function fncGetInitData()
        ' The per-user COM settings are copied over the local file before it is read, so the user
        ' copy wins. The COM settings result does not enter the return value; only the Type and
        ' Compoway reads do. Because VB And does not short-circuit, the Compoway read still runs
        ' when the Type read fails.
        Dim RtnC As Boolean = False
        subCopyAppDataComSettingsFile()
        'Com設定取得
        fncGetComSettingData()

        'Type.iniから取得
        RtnC = fncGetTypeData()
        RtnC = RtnC And fncGetCompowayData()

        Return RtnC
    End Function
    ''' <summary>
    ''' Type.iniファイルを取得
    ''' </summary>
    ''' <returns>True:成功、False:失敗</returns>
    Public Function fncGetTypeData() As Boolean
        Dim RtnCode As Boolean = False
        Dim iRtn As Integer
        ' Sections "000" up to "255" are read in order, and reading stops at the first missing
        ' section, so the numbering must run without gaps from "000".
        Dim mUpper As Integer = 255     'IDの最大値をセット

        Dim TypeIni As String

        TypeIni = My.Application.Info.DirectoryPath & "\" & C_INI_TYPE
        If System.IO.File.Exists(TypeIni) = False Then    '設定ファイル確認

            ' Exit Function here returns the function's default value, False.
            Exit Function

        End If

        Dim Key As String
        Dim Section As String
        Dim strBuff As String
        Try

            'Type取得

            For iRtn = 0 To mUpper

                ' Example: iRtn 7 formats as "007".
                Section = String.Format("{0:000}", iRtn)

                ' Without a key argument GetIni yields the section's key list, which is empty when
                ' the section does not exist.
                strBuff = GetIni(TypeIni, Section)
                If strBuff = "" Then Exit For


                ' p_Type grows one element at a time and keeps the earlier entries.
                ReDim Preserve p_Type(iRtn)
                p_Type(iRtn) = New clsType


                With p_Type(iRtn)
                    'デバイスID
                    Key = C_INI_TYPE_KEY_DID
                    strBuff = GetIni(TypeIni, Section, Key)
                    ' A missing required key (Did, Name, CHNum or ChildNode) returns False at
                    ' once. p_Type then keeps the entries read so far plus the current, partly
                    ' filled one.
                    If strBuff = "" Then Exit Function
                    ' CByte throws on non-numeric text or values outside 0 to 255. The exception
                    ' is swallowed below and the function returns False.
                    .Did = CByte(strBuff)

                    '名称
                    Key = C_INI_TYPE_KEY_NAME
                    strBuff = GetIni(TypeIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .Name = strBuff

                    'Ch数
                    Key = C_INI_TYPE_KEY_CHNUM
                    strBuff = GetIni(TypeIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .CHNum = CInt(strBuff)

                    '親機
                    Key = C_INI_TYPE_KEY_CHILDNODE
                    strBuff = GetIni(TypeIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    ' Only the value 1 marks a parent node; any other integer gives False.
                    .ChildNode = (CInt(strBuff) = 1)

                    'オプション名
                    Key = C_INI_TYPE_KEY_OPTIONNAME
                    strBuff = GetIni(TypeIni, Section, Key)
                    If strBuff <> "" Then
                        ' Optional key, with "@" separating the suffixes. Example: "A@B" becomes
                        ' {"A","B"}. When the key is absent, OptionName stays as the new clsType
                        ' left it.
                        .OptionName = Split(strBuff, "@")
                    End If
                End With

            Next iRtn

            ' After Exit For at index n, p_Type already ends at n-1, so this line leaves it
            ' unchanged. If section "000" is missing the array becomes zero-length. When all 256
            ' sections exist the loop ends with iRtn at 256, and indexes 0 to 255 are kept.
            ReDim Preserve p_Type(iRtn - 1)

            RtnCode = True

        Catch ex As FileNotFoundException
            'ファイル無ケース
        Catch ex As Exception
        End Try

        Return RtnCode

    End Function


    Public Function fncSetTypeData() As Boolean
        ' Serializes the whole p_Type array to Type.xml next to the executable, replacing any
        ' existing file. Any failure is shown in a message box and returns False.
        Dim RtnCode As Boolean = False
        'Xmlファイル
        Dim TypeXmlPath As String
        Dim serializer As System.Xml.Serialization.XmlSerializer

        TypeXmlPath = My.Application.Info.DirectoryPath & "\" & C_XML_TYPE

        Try
            'オブジェクトの型を指定する
            serializer = New System.Xml.Serialization. _
                    XmlSerializer(GetType(clsType()))
            '書き込むファイルが既に存在している場合は、上書きする
            Using fileStream As New System.IO.FileStream( _
                TypeXmlPath, System.IO.FileMode.Create)
                'Typeオブジェクトをシリアル化して書き込む
                serializer.Serialize(fileStream, p_Type)
            End Using
            RtnCode = True

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return RtnCode


    End Function

    ''' <summary>
    ''' ComSettings.iniファイルをAppdataからカレント用に上書きコピー
    ''' </summary>
    Public Sub subCopyAppDataComSettingsFile()
        ' Copies the per-user ComSettings.ini over the one next to the executable when the user
        ' copy exists. Errors are ignored, leaving the local file as it was.
        Dim dataComSetIni, cuurentComSetIni As String
        dataComSetIni = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) &
            "\" & C_FOLDER_OMRON & "\" & C_FOLDER_ESM & "\" & C_INI_COMSETTING
        cuurentComSetIni = My.Application.Info.DirectoryPath & "\" & C_INI_COMSETTING
        Try
            If System.IO.File.Exists(dataComSetIni) = True Then
                System.IO.File.Copy(dataComSetIni, cuurentComSetIni, True)
            End If
        Catch ex As Exception
            '失敗してもしょうがない
        End Try

    End Sub

    ''' <summary>
    ''' ComSettings.iniファイルを常用フォルダに書き込み
    ''' </summary>
    Public Sub subCopyMyComSettingsFile()
        ' Reverse of subCopyAppDataComSettingsFile: creates the per-user folder if needed and
        ' copies the local ComSettings.ini into it, overwriting the old copy. Errors are ignored.
        Dim dataDir As String
        Dim dataComSetIni, cuurentComSetIni As String
        cuurentComSetIni = My.Application.Info.DirectoryPath & "\" & C_INI_COMSETTING
        dataDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\" & C_FOLDER_OMRON & "\" & C_FOLDER_ESM
        dataComSetIni = dataDir & "\" & C_INI_COMSETTING

        Try
            If System.IO.Directory.Exists(dataDir) = False Then
                System.IO.Directory.CreateDirectory(dataDir)
            End If
            If System.IO.File.Exists(cuurentComSetIni) = True Then
                System.IO.File.Copy(cuurentComSetIni, dataComSetIni, True)
            End If
        Catch ex As Exception
            '失敗してもしょうがない
        End Try

    End Sub


    Public Function fncGetComSettingData() As Boolean
        ' Reads sections "000" to "255" into p_Device_Tmp and stops at the first missing one; each
        ' entry's ID is its section index. Returns False when the file is absent, a required key
        ' is empty, or a conversion throws.
        Dim RtnCode As Boolean = False
        Dim iRtn As Integer
        Dim iFormat As Integer
        Dim mUpper As Integer = 255     'IDの最大値をセット

        Dim ComSetIni As String

        ComSetIni = My.Application.Info.DirectoryPath & "\" & C_INI_COMSETTING
        If System.IO.File.Exists(ComSetIni) = False Then    '設定ファイル確認

            Return False

        End If

        Dim Key As String
        Dim Section As String
        Dim strBuff As String
        Try

            'Com設定取得

            For iRtn = 0 To mUpper

                Section = String.Format("{0:000}", iRtn)

                strBuff = GetIni(ComSetIni, Section)
                If strBuff = "" Then Exit For


                ReDim Preserve p_Device_Tmp(iRtn)
                p_Device_Tmp(iRtn) = New clsDevice


                With p_Device_Tmp(iRtn)
                    'フォーマットNo
                    Key = C_INI_COM_KEY_COMFORMAT
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    iFormat = CInt(strBuff)

                    ' An unknown format number is replaced with ES rather than failing the read;
                    ' only ES, CMPWF and TEST are kept as read.
                    If iFormat <> clsDevice.EN_COM_FORMAT.ES And _
                        iFormat <> clsDevice.EN_COM_FORMAT.CMPWF And _
                        iFormat <> clsDevice.EN_COM_FORMAT.TEST Then

                        .ComFormat = clsDevice.EN_COM_FORMAT.ES

                    Else

                        .ComFormat = CType(iFormat, clsDevice.EN_COM_FORMAT)
                    End If

                    Key = C_INI_COM_KEY_PROTOCOL
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    ' The protocol number is cast to the enum without a range check, so any
                    ' integer is stored.
                    .Protocol = CType(CInt(strBuff), clsDevice.EN_PROTOCOL)

                    'IPAddress
                    Key = C_INI_COM_KEY_IPADDRESS
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .IPAddress = strBuff

                    'IPPort
                    Key = C_INI_COM_KEY_IPPORT
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .IPPort = CInt(strBuff)

                    'USBPort
                    Key = C_INI_COM_KEY_USBPORT
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .USBPort = CInt(strBuff)
                    'Ch
                    Key = C_INI_COM_KEY_CHNUM
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .CHNum = CInt(strBuff)

                    'COM
                    Key = C_INI_COM_KEY_COM
                    ' COM is read with "1" as its default, so a missing COM key yields "1" and
                    ' never stops the read. The other keys have no default and end it.
                    strBuff = GetIni(ComSetIni, Section, Key, 1)
                    If strBuff = "" Then Exit Function
                    .COMNum = strBuff

                    .ID = iRtn
                End With

            Next iRtn

            ' When section "000" is missing, p_Device_Tmp is left untouched, so the count is
            ' updated only if the array exists. An early exit leaves p_ComSettingCnt as it was.
            If p_Device_Tmp IsNot Nothing Then
                p_ComSettingCnt = p_Device_Tmp.Length
            End If

            RtnCode = True

        Catch ex As Exception
        End Try

        Return RtnCode
    End Function


    Public Function fncSetComSettingData() As Boolean
        ' The file is deleted first so that sections beyond the current array do not survive; then
        ' one section per element is written, named by its index. CStr on an enum writes its
        ' numeric value, which fncGetComSettingData reads back with CInt.
        Dim RtnCode As Boolean = False
        Dim iRtn As Integer
        Dim ComSetIni As String
        'ファイルがあれば消す
        ComSetIni = My.Application.Info.DirectoryPath & "\" & C_INI_COMSETTING

        Dim Key As String
        Dim Section As String
        Dim Value As String

        Try

            If System.IO.File.Exists(ComSetIni) = True Then    '設定ファイル確認
                System.IO.File.Delete(ComSetIni)
            End If

            'Com設定書き込み

            For iRtn = LBound(p_Device_Tmp) To UBound(p_Device_Tmp)

                ' If p_Device_Tmp is Nothing, LBound throws inside the Try, the error is shown in
                ' a message box and False is returned.
                With p_Device_Tmp(iRtn)

                    Section = String.Format("{0:000}", iRtn)
                    'フォーマットNo
                    Key = C_INI_COM_KEY_COMFORMAT
                    Value = CStr(.ComFormat)
                    PutIni(ComSetIni, Section, Key, Value)
                    'プロトコル
                    Key = C_INI_COM_KEY_PROTOCOL
                    Value = CStr(.Protocol)
                    PutIni(ComSetIni, Section, Key, Value)
                    'IPAddress
                    Key = C_INI_COM_KEY_IPADDRESS
                    Value = .IPAddress
                    PutIni(ComSetIni, Section, Key, Value)

                    'IPPort
                    Key = C_INI_COM_KEY_IPPORT
                    Value = CStr(.IPPort)
                    PutIni(ComSetIni, Section, Key, Value)
                    'USBPort
                    Key = C_INI_COM_KEY_USBPORT
                    Value = CStr(.USBPort)
                    PutIni(ComSetIni, Section, Key, Value)

                    'Ch
                    Key = C_INI_COM_KEY_CHNUM
                    Value = CStr(.CHNum)
                    PutIni(ComSetIni, Section, Key, Value)
                    'COM
                    Key = C_INI_COM_KEY_COM
                    Value = .COMNum
                    PutIni(ComSetIni, Section, Key, Value)
                End With
            Next iRtn

            RtnCode = True

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return RtnCode
    End Function
    ''' <summary>
    ''' 接続中デバイス情報をファイルに書き込み
    ''' </summary>
    ''' <returns>True:成功、False:失敗</returns>
    Public Function fncSetConnectingInfo() As Boolean
        ' Writes each p_Device entry into tmp\ConnectingInfo.wci next to the executable, using the
        ' same section and key layout as ComSettings.ini. The folder is created if needed and the
        ' previous file removed first, so only current devices remain.
        Dim RtnCode As Boolean = False
        Dim iRtn As Integer
        Dim tmpDir, ConnectInfo As String
        'フォルダがなければ作って、ファイルを消す
        tmpDir = My.Application.Info.DirectoryPath & "\" & C_FOLDER_TMP
        ConnectInfo = My.Application.Info.DirectoryPath & "\" & C_FOLDER_TMP & "\" & C_WCI_CONNECTINGINFO

        Dim Key As String
        Dim Section As String
        Dim Value As String

        Try
            If System.IO.Directory.Exists(tmpDir) = False Then
                System.IO.Directory.CreateDirectory(tmpDir)
            End If
            If System.IO.File.Exists(ConnectInfo) = True Then
                System.IO.File.Delete(ConnectInfo)
            End If

            '接続情報書き込み

            For iRtn = LBound(p_Device) To UBound(p_Device)

                With p_Device(iRtn)

                    Section = String.Format("{0:000}", iRtn)
                    'フォーマットNo
                    Key = C_INI_COM_KEY_COMFORMAT
                    Value = CStr(.ComFormat)
                    PutIni(ConnectInfo, Section, Key, Value)
                    'プロトコル
                    Key = C_INI_COM_KEY_PROTOCOL
                    Value = CStr(.Protocol)
                    PutIni(ConnectInfo, Section, Key, Value)
                    'IPAddress
                    Key = C_INI_COM_KEY_IPADDRESS
                    Value = .IPAddress
                    PutIni(ConnectInfo, Section, Key, Value)

                    'IPPort
                    Key = C_INI_COM_KEY_IPPORT
                    Value = CStr(.IPPort)
                    PutIni(ConnectInfo, Section, Key, Value)
                    'USBPort
                    Key = C_INI_COM_KEY_USBPORT
                    Value = CStr(.USBPort)
                    PutIni(ConnectInfo, Section, Key, Value)

                    'Ch
                    Key = C_INI_COM_KEY_CHNUM
                    Value = CStr(.CHNum)
                    PutIni(ConnectInfo, Section, Key, Value)
                    'COM
                    Key = C_INI_COM_KEY_COM
                    Value = .COMNum
                    PutIni(ConnectInfo, Section, Key, Value)
                End With
            Next iRtn

            RtnCode = True

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return RtnCode
    End Function
    ''' <summary>
    ''' INIファイル読込
    ''' </summary>
    ''' <param name="strIniPath">INIファイルパス</param>
    ''' <param name="strSection">セクション名</param>
    ''' <param name="strKey">Key名</param>
    ''' <param name="strDefault">初期値</param>
    ''' <returns>読込値</returns>
    Private Function GetIni(ByVal strIniPath As String, Optional ByVal strSection As String = Nothing, Optional ByVal strKey As String = Nothing, Optional ByVal strDefault As String = "") As String
        ' Omitting the key returns the section's key names, and omitting both returns the section
        ' names; callers use these forms only to test for emptiness.
        Dim strBuff As String
        Dim strVal As System.Text.StringBuilder
        Dim RTN As Integer

        strBuff = Space(1000)
        strVal = New System.Text.StringBuilder(&H100)

        ' The buffer holds 256 characters, so a longer value comes back cut to 255 characters.
        RTN = GetPrivateProfileString(strSection, strKey, "", strVal, Convert.ToUInt32(strVal.Capacity), strIniPath)

        ' An empty result, whether from a missing key or an empty value, is replaced by
        ' strDefault.
        If strVal.Length = 0 Then
            strBuff = strDefault.ToString
        Else
            strBuff = strVal.ToString
        End If
        Return strBuff
    End Function
    ''' <summary>
    ''' INIファイル書込
    ''' </summary>
    ''' <param name="strIniPath">INIファイルパス</param>
    ''' <param name="strSection">セクション名</param>
    ''' <param name="strKey">Key名</param>
    ''' <param name="strVal">値</param>
    Private Sub PutIni(ByVal strIniPath As String, ByVal strSection As String, ByVal strKey As String, ByVal strVal As String)
        ' WritePrivateProfileString creates the file and the section when they are absent. The
        ' result code is discarded, so a failed write is silent.
        WritePrivateProfileString(strSection, strKey, strVal, strIniPath)
    End Sub
    ''' <summary>
    ''' Compoway.iniファイルを取得
    ''' </summary>
    ''' <returns>True:成功、False:失敗</returns>
    Public Function fncGetCompowayData() As Boolean
        ' Reads the comma-separated model list from MODEL/NAME and builds one p_Compoway entry per
        ' model from the section of the same name. Example: NAME "A,B" fills p_Compoway(0) from
        ' section A and p_Compoway(1) from section B. Every key is required; the first empty one
        ' returns False and keeps the entries built so far.
        Dim RtnCode As Boolean = False
        Dim iRtn As Integer
        Dim Key As String
        Dim Section As String
        Dim strBuff As String
        Dim strArray As String()
        Dim ComSetIni As String

        ComSetIni = My.Application.Info.DirectoryPath & "\" & C_INI_COMPOWAY
        If System.IO.File.Exists(ComSetIni) = False Then    '設定ファイル確認

            Return False

        End If

        Try
            Section = C_INI_COMPOWAY_SEC_MODEL
            Key = C_INI_COMPOWAY_KEY_NAME
            strBuff = GetIni(ComSetIni, Section, Key)
            If strBuff = "" Then Exit Function

            strArray = Split(strBuff, ",")

            For iRtn = strArray.GetLowerBound(0) To strArray.GetUpperBound(0)
                ReDim Preserve p_Compoway(iRtn)
                p_Compoway(iRtn) = New clsCompowayIni
                With p_Compoway(iRtn)
                    Section = strArray(iRtn)
                    ' Section and Name both come from the list item, and Split keeps any spaces,
                    ' so list items must match the section headers exactly.
                    .Name = strArray(iRtn)

                    Key = C_INI_COMPOWAY_KEY_CHNUM
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .ChNum = CInt(strBuff)

                    Key = C_INI_COMPOWAY_KEY_DECIMAL
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .Dec = CInt(strBuff)

                    Key = C_INI_COMPOWAY_KEY_FORMAT
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .Format = CInt(strBuff)

                    Key = C_INI_COMPOWAY_KEY_INFO_S
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .INFO_S = Split(strBuff, ",")

                    Key = C_INI_COMPOWAY_KEY_INFO_R
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .INFO_R = Split(strBuff, ",")

                    Key = C_INI_COMPOWAY_KEY_DEMAND_S
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .DEMAND_S = Split(strBuff, ",")

                    Key = C_INI_COMPOWAY_KEY_DEMAND_R
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    .DEMAND_R = Split(strBuff, ",")

                    Key = C_INI_COMPOWAY_KEY_OPTIONNAME
                    strBuff = GetIni(ComSetIni, Section, Key)
                    If strBuff = "" Then Exit Function
                    ' Like the other list keys, OPTIONNAME is split on commas. It supplies the
                    ' channel suffixes that fncGetOptionName uses for COM devices.
                    .OptionName = Split(strBuff, ",")
                End With
            Next iRtn

            RtnCode = True

        Catch ex As FileNotFoundException
            'ファイル無ケース
        Catch ex As Exception
        End Try

        Return RtnCode
    End Function


#End Region
#Region "Device関連処理"
    ''' <summary>
    ''' Type.iniに定義されているDID一覧をチェック
    ''' </summary>
    ''' <param name="Did">DID</param>
    ''' <param name="orgProtocol">通信ポート区分</param>
    ''' <returns>True:定義あり</returns>
    Public Function fncChkTypeDid(ByVal Did As Byte, Optional ByVal orgProtocol As clsDevice.EN_PROTOCOL = clsDevice.EN_PROTOCOL.TCPIP) As Boolean
        ' COM devices are always accepted. Otherwise the function returns True only when some
        ' p_Type entry has the same DID.
        Dim RetC As Boolean = False
        Dim iRtn As Integer

        If orgProtocol = clsDevice.EN_PROTOCOL.COM Then Return True

        For iRtn = LBound(p_Type) To UBound(p_Type)
            If Did = p_Type(iRtn).Did Then
                RetC = True
                Exit For
            End If
        Next iRtn

        Return RetC

    End Function
    ''' <summary>
    ''' Type.iniに定義されているDIDに対する名称を返す
    ''' </summary>
    ''' <param name="Did">DID</param>
    ''' <param name="orgProtocol">通信ポート区分</param>
    ''' <returns>名称</returns>
    Public Function fncGetTypeName(ByVal Did As Byte, Optional ByVal orgProtocol As clsDevice.EN_PROTOCOL = clsDevice.EN_PROTOCOL.TCPIP) As String
        Dim iRtn As Integer
        Dim TypeName As String = ""

        If orgProtocol = clsDevice.EN_PROTOCOL.COM Then
            ' For COM the DID is ignored, and the name is the first four characters of the model
            ' at p_ActiveCompoway.
            TypeName = Mid(p_Compoway(p_ActiveCompoway).Name, 1, 4)
            Return TypeName
        End If

        For iRtn = LBound(p_Type) To UBound(p_Type)
            If Did = p_Type(iRtn).Did Then
                TypeName = p_Type(iRtn).Name
                Exit For
            End If
        Next iRtn

        Return TypeName

    End Function
    ''' <summary>
    ''' Type.iniに定義されているChを返す。
    ''' </summary>
    ''' <param name="Did">DID</param>
    ''' <param name="orgProtocol">通信ポート区分</param>
    ''' <returns>Ch数</returns>
    Public Function fncGetTypeCHNum(ByVal Did As Byte, Optional ByVal orgProtocol As clsDevice.EN_PROTOCOL = clsDevice.EN_PROTOCOL.TCPIP) As Integer
        Dim iRtn As Integer
        ' For COM the channel count of the active Compoway model is returned. Otherwise it is the
        ' first p_Type match, or 0 when no entry has the DID.
        Dim CHNum As Integer = 0

        If orgProtocol = clsDevice.EN_PROTOCOL.COM Then
            CHNum = p_Compoway(p_ActiveCompoway).ChNum
            Return CHNum
        End If

        For iRtn = LBound(p_Type) To UBound(p_Type)
            If Did = p_Type(iRtn).Did Then
                CHNum = p_Type(iRtn).CHNum
                Exit For
            End If
        Next iRtn

        Return CHNum

    End Function
    ''' <summary>
    ''' Type.iniに定義されている親機かどうかを返す。
    ''' </summary>
    ''' <param name="Did">DID</param>
    ''' <param name="orgProtocol">通信ポート区分</param>
    ''' <returns>True:親機</returns>
    Public Function fncGetTypeChildNode(ByVal Did As Byte, Optional ByVal orgProtocol As clsDevice.EN_PROTOCOL = clsDevice.EN_PROTOCOL.TCPIP) As Boolean
        Dim iRtn As Integer
        Dim ChildNode As Boolean = False

        ' COM devices always report False here. Callers that pass TCPIP explicitly still get the
        ' Type.ini answer.
        If orgProtocol = clsDevice.EN_PROTOCOL.COM Then
            ChildNode = False
            Return ChildNode
        End If

        For iRtn = LBound(p_Type) To UBound(p_Type)
            If Did = p_Type(iRtn).Did Then
                ChildNode = p_Type(iRtn).ChildNode
                Exit For
            End If
        Next iRtn

        Return ChildNode

    End Function
    ''' <summary>
    ''' Type.iniに定義されている計測順(計測ボタン）を返す
    ''' </summary>
    ''' <param name="Did">DID</param>
    ''' <param name="orgProtocol">通信ポート区分</param>
    ''' <returns>オプション名</returns>
    Public Function fncGetTypeOptionName(ByVal Did As Byte, ByVal orgProtocol As clsDevice.EN_PROTOCOL) As String()
        ' Returns Nothing when the DID is unknown or its Type.ini entry had no OptionName;
        ' fncGetOptionName then falls back to channel numbers. For COM it returns the active
        ' model's array.
        Dim OptionName() As String = Nothing
        Dim iRtn As Integer

        If orgProtocol = clsDevice.EN_PROTOCOL.COM Then
            OptionName = p_Compoway(p_ActiveCompoway).OptionName
            Return OptionName
        End If

        For iRtn = LBound(p_Type) To UBound(p_Type)
            If Did = p_Type(iRtn).Did Then
                If p_Type(iRtn).OptionName Is Nothing Then Exit For
                OptionName = p_Type(iRtn).OptionName
                Exit For
            End If
        Next iRtn

        Return OptionName
    End Function

    ''' <summary>
    ''' ファイル書き込み
    ''' </summary>
    ''' <param name="Path">パス</param>
    ''' <param name="Msg">書き込み文字列</param>
    ''' <returns>書き込み結果</returns>
    Public Function fncWriteFile(ByVal Path As String, _
                                 ByVal Msg As String) As Boolean
        ' Appends two lines, the current time and then the message, creating the file if needed.
        ' Any I/O error returns False with no message.
        Dim boolRet As Boolean = False

        Try
            ' StreamWriter を生成（追記）
            Using sw As StreamWriter = New StreamWriter(Path, True)
                ' 日時とメッセージを書き込む
                sw.WriteLine(Now.ToString())
                sw.WriteLine(Msg)
            End Using
            ' 書き込み成功
            boolRet = True

        Catch ex As Exception
            ' 例外が発生した時の処理 
        End Try

        Return boolRet

    End Function
    ''' <summary>
    ''' 指定デバイスに接続しているネットワーク情報を取得し、構造体に格納する
    ''' </summary>
    ''' <param name="Device">デバイス</param>
    ''' <param name="NetWork">ネットワーク情報</param>
    ''' <returns>取得結果</returns>
    Public Function SetNetworkInfo(ByVal Device As clsDevice, _
                                   ByVal NetWork As clsNetwork) As Boolean
        'リターンコード
        Dim RetC As Boolean = False
        '子機数
        Dim ChildNodeNum As Byte = Nothing
        ' The device is queried in a fixed sequence with 50 ms pauses between commands: device
        ' info, then an optional DID correction, a support check and the parent setup. For parent
        ' nodes it continues with the child count, an optional child offset and each child's info.
        ' Any failed query exits with False; an unsupported DID shows a message and returns False.
        Dim iRtn As Integer
        Dim blnChildNode As Boolean = False
        'Senser型
        Dim Senser As clsSenser
        '子機
        Dim ChildSenser As clsSenser
        Dim MACAdrs As UInt64 = Nothing
        Dim Did As Byte = Nothing
        ' Child query indexes start at this offset, which is 1 unless the device reports another.
        ' Example: 3 children with offset 1 are queried at indexes 1, 2 and 3.
        Dim ChildOffSet As Byte = 1
        Dim Sid As Byte
        Dim Coefficient As Decimal
        Dim Name As String = ""
        Dim SerialNum As String = ""
        Dim ParentChNum As Integer = Nothing
        Dim ParentCH As Integer = 0


        Try
            ' Did, Coefficient and SerialNum are read after this call; if it fails, nothing below
            ' runs.
            If Not Device.fncGetDeviceInfo(Did, Coefficient, SerialNum, 3000, 3, clsDevice.EN_ERR_MSG.MSG_ON, 3000) Then Exit Function
            Senser = New clsSenser(0, 255, 0, "", "", 0, 0, False)

            With Senser
                ' DID 99 is replaced by 192, 193 or 194 when fncGetChannelNum reports channel 1, 2
                ' or 3. Any other channel value leaves 99, which then must appear in Type.ini to
                ' pass the check below.
                If Did = 99 Then
                    '単体デバイスは親機と子機で同時に接続している
                    System.Threading.Thread.Sleep(50)
                    Device.fncGetChannelNum(Device.IPAddress, Device.IPPort, ParentCH, 3000, 3)
                    If ParentCH = 1 Then
                        Did = 192
                    ElseIf ParentCH = 2 Then
                        Did = 193
                    ElseIf ParentCH = 3 Then
                        Did = 194
                    End If
                End If
                'サポートDID外ならキャンセル
                If Not fncChkTypeDid(Did, Device.Protocol) Then
                    'サポート対象外を示すエラーメッセージを出力
                    MsgBox(My.Resources.IDS_MSG_CNCT_ERR_NONSUPO_DEVICE, MsgBoxStyle.Exclamation Or vbOKOnly)
                    Return RetC
                End If

                .Did = Did
                .SerialNum = SerialNum
                ' The channel count source depends on the format. TEST uses the count configured
                ' for the device, CMPWF uses the active Compoway model, and every other format
                ' uses the Type.ini entry for the DID.
                If Device.ComFormat = clsDevice.EN_COM_FORMAT.TEST Then
                    '評価モードのCh数は評価モード設定のCh数
                    .CHNum = Device.CHNum
                ElseIf Device.ComFormat = clsDevice.EN_COM_FORMAT.CMPWF Then
                    .CHNum = fncGetTypeCHNum(.Did, clsDevice.EN_PROTOCOL.COM)
                Else
                    .CHNum = fncGetTypeCHNum(.Did, clsDevice.EN_PROTOCOL.TCPIP)
                End If
                NetWork.ParentNodeInfo = Senser

                ' Parent status always comes from Type.ini, whatever the device's protocol.
                blnChildNode = fncGetTypeChildNode(.Did, clsDevice.EN_PROTOCOL.TCPIP)

                '親機なら子機の数を取得
                If blnChildNode Then
                    'コマンド間隔のため待ち時間を追加
                    System.Threading.Thread.Sleep(50)

                    If Not Device.fncGetChildNum(ChildNodeNum, 3000, 3, clsDevice.EN_ERR_MSG.MSG_ON, 3000) Then Exit Function
                    NetWork.ChildNodeNum = ChildNodeNum

                    '子機のIDオフセット
                    If Did = 98 And Coefficient > 1 Then
                        'コマンド間隔のため待ち時間を追加
                        System.Threading.Thread.Sleep(50)

                        ' The offset is requested only when the parent DID is 98 and Coefficient
                        ' exceeds 1. This test runs before the child loop overwrites Did.
                        If Not Device.fncGetChildOffset(ChildOffSet, 3000, 3, clsDevice.EN_ERR_MSG.MSG_ON, 3000) Then Exit Function

                    End If

                    '子機の構造体に格納
                    '50ms間隔を空けてコマンドを発行
                    For iRtn = 0 To NetWork.ChildNodeNum - 1

                        'コマンド間隔のため待ち時間を追加
                        System.Threading.Thread.Sleep(50)
                        ' Each child reply overwrites Did, MACAdrs and Sid, which are then copied
                        ' into a new clsSenser. The child's channel count comes from Type.ini by
                        ' its DID, or 0 if the DID is unknown.
                        If Not Device.fncGetChildInfo(iRtn + ChildOffSet, MACAdrs, Did, Sid, 3000, 3, clsDevice.EN_ERR_MSG.MSG_ON, 3000) Then Exit Function
                        '子機インスタンス生成
                        ChildSenser = New clsSenser(0, 255, 0, "", "", 0, 0, False)
                        With ChildSenser
                            .MACAdrs = MACAdrs
                            .Did = Did
                            .Sid = Sid
                            .CHNum = fncGetTypeCHNum(.Did, clsDevice.EN_PROTOCOL.TCPIP)
                        End With

                        '子機を構造体に格納
                        NetWork.ChildNodeInfo(iRtn) = ChildSenser
                        'DoEvents
                        My.Application.DoEvents()
                    Next iRtn
                End If
            End With

            '選択デバイスにシリアルをコピー
            Device.SerialNum = NetWork.ParentNodeInfo.SerialNum
            ' The parent's serial number and name and the network's channel count are copied back
            ' onto the device only after every query has succeeded.
            Device.Name = NetWork.ParentNodeInfo.Name
            Device.CHNum = NetWork.ChNum

            RetC = True

        Catch ex As Exception
            ' An exception from any query is shown in a message box and returns False.
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try

        Return RetC

    End Function
    ''' <summary>
    ''' 計測Chクラス作成、設定
    ''' </summary>
    Public Sub CreateMeasure()
        ' Builds p_Measure's flat channel list. Each network contributes its parent channels,
        ' followed by each child's channels in order. ChCnt runs across all networks, so CHNo is
        ' 1-based and continuous. Example: network 0 with a 2-channel parent and one 3-channel
        ' child gives CHNo 1 to 5, and network 1 continues at 6.
        Dim ChNum As Integer = 0
        Dim ChCnt As Integer = 0
        Dim iRtn As Integer
        Dim jRtn As Integer
        Dim kRtn As Integer
        Dim MeasCH As clsMeasCH

        '計測クラスに接続情報格納
        p_Measure.Device = p_Device
        p_Measure.Network = p_Network

        'ネットワーク毎
        For iRtn = LBound(p_Network) To UBound(p_Network)
            '接続デバイスの全計測Ch数からCh数を設定
            ChNum = ChNum + p_Network(iRtn).ChNum
        Next

        ' The channel total is the sum of each network's ChNum. It is set before the CHInfo
        ' entries are filled by the running index ChCnt.
        p_Measure.CHNum = ChNum

        'ネットワーク毎
        For iRtn = LBound(p_Network) To UBound(p_Network)

            With p_Network(iRtn)
                ' MeasKind is the 0-based channel index within the node and selects the name
                ' suffix. p_Measure.Device(iRtn) pairs network iRtn with device iRtn, so both
                ' arrays must share indexes.
                If .ParentNodeInfo.CHNum > 0 Then
                    '親機計測Ch数分インスタンス生成
                    For kRtn = 0 To .ParentNodeInfo.CHNum - 1
                        MeasCH = New clsMeasCH
                        '計測Chに計測NO設定
                        MeasCH.CHNo = ChCnt + 1
                        '計測Chにネットワーク番号設定
                        MeasCH.NWNo = CByte(.NWNo)
                        '計測Chにdid設定
                        MeasCH.Did = .ParentNodeInfo.Did
                        '計測Chにsid設定
                        MeasCH.Sid = .ParentNodeInfo.Sid
                        '計測Chに計測種類設定
                        MeasCH.MeasKind = kRtn
                        '計測Chに表示名称設定
                        MeasCH.Name = .ParentNodeInfo.Name & fncGetOptionName(MeasCH.Did, MeasCH.MeasKind, p_Measure.Device(iRtn).Protocol)
                        '計測Chにユーザー係数設定
                        MeasCH.Coefficient = .ParentNodeInfo.Coefficient

                        '計測Chに計測Chクラスを格納
                        p_Measure.CHInfo(ChCnt) = MeasCH

                        'Ch数加算
                        ChCnt = ChCnt + 1
                    Next
                End If

                If .ChildNodeNum > 0 Then
                    '子機計測Ch数分インスタンス生成
                    For jRtn = 0 To .ChildNodeNum - 1
                        ' A child with zero channels adds no entries and does not advance ChCnt.
                        If .ChildNodeInfo(jRtn).CHNum > 0 Then
                            '子機計測Ch数分インスタンス生成
                            For kRtn = 0 To .ChildNodeInfo(jRtn).CHNum - 1
                                MeasCH = New clsMeasCH
                                '計測Chに計測NO設定
                                MeasCH.CHNo = ChCnt + 1
                                '計測Chにネットワーク番号設定
                                MeasCH.NWNo = CByte(.NWNo)
                                '計測Chにdid設定
                                MeasCH.Did = .ChildNodeInfo(jRtn).Did
                                '計測Chにsid設定
                                MeasCH.Sid = .ChildNodeInfo(jRtn).Sid
                                '計測Chに計測種類設定
                                MeasCH.MeasKind = kRtn
                                '計測Chに表示名称設定
                                MeasCH.Name = .ChildNodeInfo(jRtn).Name & fncGetOptionName(MeasCH.Did, MeasCH.MeasKind, p_Measure.Device(iRtn).Protocol)
                                '計測Chにユーザー係数設定
                                MeasCH.Coefficient = .ChildNodeInfo(jRtn).Coefficient

                                '計測Chに計測Chクラスを格納
                                p_Measure.CHInfo(ChCnt) = MeasCH

                                ChCnt = ChCnt + 1

                            Next
                        End If
                    Next
                End If

            End With
        Next iRtn

    End Sub
    ''' <summary>
    ''' 表示Ch名称後ろにつける接尾辞を返す
    ''' </summary>
    ''' <param name="Did">DID</param>
    ''' <param name="measKind">測定種別</param>
    ''' <param name="orgProtocol">通信ポート区分</param>
    ''' <returns>接尾辞</returns>
    ''' <remarks>表示Ch Option Name から取得する。定義がなければCh No</remarks>
    Private Function fncGetOptionName(ByVal Did As Byte, ByVal measKind As Integer, ByVal orgProtocol As clsDevice.EN_PROTOCOL) As String
        ' The suffix is "-" plus the option name at index measKind, or the 1-based channel number
        ' when the list is missing or too short. Example: options {"A","B"} give "-B" for measKind
        ' 1 and "-3" for measKind 2.
        Dim RtnC As String = ""
        Dim OptionName() As String

        OptionName = fncGetTypeOptionName(Did, orgProtocol) 'ComPortならコンポウェイから、TCP/IPならtypeファイルから取得

        'オプション名があるか
        If OptionName IsNot Nothing Then
            'オプション名配列の要素数が測定種別より多い
            If OptionName.Length > measKind Then
                '定義されている場合は定義されている名前を返す
                RtnC = OptionName(measKind)
            Else
                'オプションが存在しない場合はCh Noを返す
                RtnC = CStr(measKind + 1)
            End If
        Else

            'オプションが存在しない場合はCh Noを返す
            RtnC = CStr(measKind + 1)
        End If

        RtnC = "-" & RtnC

        Return RtnC

    End Function
    ''' <summary>
    ''' デバイス名称設定
    ''' </summary>
    ''' <param name="NetWork">ネットワーク情報</param>
    ''' <param name="Device">デバイス情報</param>
    Public Sub subSetDeviceName(ByVal NetWork() As clsNetwork, ByVal Device() As clsDevice)
        ' A 256-entry counter indexed by DID, so every Byte DID has a slot. Counts accumulate per
        ' DID across all networks, for parents and children alike.
        Dim DeviceKindCnt() As Byte = CType(Array.CreateInstance(GetType(Byte), &H100), Byte())
        Dim iRtn As Integer
        Dim jRtn As Integer
        Dim DevNo As String
        Dim TypeName As String = ""
        Dim DevNum As Integer = 0
        Dim strArray() As String
        Dim tmpNetwork As clsNetwork
        Dim Did As Integer
        Dim MaxLen As Integer

        ' Only nodes whose NameEdit is False get a generated name "TypeName_DevNo", with "_Sid"
        ' added for children. The counters are increased even for user-edited names, so TEST
        ' numbering includes them.
        If p_DeviceCnt > 0 Then
            '全デバイス接続されている
            For iRtn = LBound(NetWork) To UBound(NetWork)
                tmpNetwork = NetWork(iRtn)
                TypeName = fncGetTypeName(tmpNetwork.ParentNodeInfo.Did, Device(iRtn).Protocol)
                DeviceKindCnt(tmpNetwork.ParentNodeInfo.Did) += 1
                If tmpNetwork.ParentNodeInfo.NameEdit = False Then
                    If Device(iRtn).Protocol = clsDevice.EN_PROTOCOL.TEST Then
                        ' TEST devices are numbered by their order among nodes with the same DID;
                        ' the second such node gets "2".
                        DevNo = CStr(DeviceKindCnt(tmpNetwork.ParentNodeInfo.Did))
                    ElseIf Device(iRtn).Protocol = clsDevice.EN_PROTOCOL.COM Then
                        ' COM ports drop the "COM" text and are padded to three digits: "COM3"
                        ' becomes "003".
                        DevNo = Right("000" & Replace(Device(iRtn).COMNum, C_INI_COM_KEY_COM, ""), 3)
                    Else
                        ' TCP/IP names use the last part of the address as three digits; a last
                        ' part of 25 gives "025". The address needs at least four dot-separated
                        ' parts.
                        strArray = Split(Device(iRtn).IPAddress, ".")
                        DevNo = String.Format("{0:000}", CInt(strArray(3)))
                    End If
                    tmpNetwork.ParentNodeInfo.Name = TypeName & "_" & DevNo
                End If

                If tmpNetwork.ChildNodeNum > 0 Then
                    For jRtn = 0 To tmpNetwork.ChildNodeNum - 1
                        TypeName = fncGetTypeName(tmpNetwork.ChildNodeInfo(jRtn).Did, Device(iRtn).Protocol)
                        DeviceKindCnt(tmpNetwork.ChildNodeInfo(jRtn).Did) += 1
                        If tmpNetwork.ChildNodeInfo(jRtn).NameEdit = False Then

                            If Device(iRtn).Protocol = clsDevice.EN_PROTOCOL.TEST Then
                                DevNo = CStr(DeviceKindCnt(tmpNetwork.ChildNodeInfo(jRtn).Did))
                            Else
                                ' Child numbering has no COM branch: every non-TEST protocol uses
                                ' the last part of the device's IP address.
                                strArray = Split(Device(iRtn).IPAddress, ".")
                                DevNo = String.Format("{0:000}", CInt(strArray(3)))
                            End If

                            ' The Sid is added with two digits; Sid 4 gives "_04".
                            tmpNetwork.ChildNodeInfo(jRtn).Name = TypeName & "_" & DevNo & "_" & String.Format("{0:00}", tmpNetwork.ChildNodeInfo(jRtn).Sid)
                        End If
                    Next
                End If
            Next
        End If

        ' Rebuilds p_DeviceTable as the distinct DIDs in ascending order and sets p_DeviceKindCnt
        ' to how many there are. With no connected devices the count becomes 0 and the table is
        ' left as it was.
        p_DeviceKindCnt = 0
        p_DeviceKindCnt = 0
        '0より大きい件数が登録されているDidをテーブルに格納
        For iRtn = LBound(DeviceKindCnt) To UBound(DeviceKindCnt)

            If DeviceKindCnt(iRtn) > 0 Then
                ReDim Preserve p_DeviceTable(p_DeviceKindCnt)
                p_DeviceTable(p_DeviceKindCnt) = CByte(iRtn)
                p_DeviceKindCnt += 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' 接続デバイス全てのCh数を取得する
    ''' </summary>
    ''' <returns>Ch数</returns>
    Public Function fncGetAllCh() As Integer
        ' Sums ChNum over p_Network. While p_DeviceCnt is 0 it returns 0 without touching
        ' p_Network.
        Dim Cnt As Integer = 0
        Dim iRtn As Integer

        If p_DeviceCnt > 0 Then
            '全デバイス接続されている
            For iRtn = LBound(p_Network) To UBound(p_Network)
                Cnt += p_Network(iRtn).ChNum
            Next
        End If
        Return Cnt
    End Function
    ''' <summary>
    ''' コンポウェイの選択されたレコードを特定
    ''' </summary>
    ''' <param name="orgName">モデル名</param>
    ''' <returns>レコード番号</returns>
    Public Function fncGetActiveCompoway(ByRef orgName As String) As Integer
        Dim iRtn As Integer
        Dim iRtc As Integer
        ' Starts from the current p_ActiveCompoway, so an empty name, a missing table, no match or
        ' an exception returns it unchanged. The first model whose name contains orgName wins;
        ' "B1" matches "AB12" because InStr finds it at position 3.
        iRtc = p_ActiveCompoway
        Try
            If p_Compoway Is Nothing = True Or orgName = "" Then Return iRtc

            For iRtn = p_Compoway.GetLowerBound(0) To p_Compoway.GetUpperBound(0)
                If InStr(p_Compoway(iRtn).Name, orgName) >= 1 Then
                    iRtc = iRtn
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        Return iRtc
    End Function

#End Region

End Module
