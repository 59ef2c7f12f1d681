''' <summary>
''' Enumerations, constants and the program-wide state shared by the forms and classes.
''' </summary>
Module mduDefine

    ''' <summary>
    ''' UI language.
    ''' </summary>
    Public Enum EN_LANGUAGE
        JPN = 0
        ENG = 1
        ZH_CHS = 2
    End Enum

    ''' <summary>
    ''' Start mode from the command line. Menus show from DEBUG_NET up, and TEST is the largest
    ''' (its logs are opened at TEST and closed from TEST up).
    ''' </summary>
    Public Enum EN_CMNDMODE
        NORMAL = 0
        DEBUG_NET = 1
        FULL = 2
        TEST = 3
    End Enum

    ''' <summary>
    ''' Did given to a CompoWay device (serial), which reports none.
    ''' </summary>
    Public Const C_DEF_DID_COM As Byte = &HFE

    '表示フォント
    Public p_FontName As String
    Public p_FontSize As Single
    Public p_FontGdiChar As Byte
    Public p_Language As EN_LANGUAGE
    Public p_CmndMode As EN_CMNDMODE
    Public p_blnClosing As Boolean

    'サーバー・通信設定
    Public p_ServerPort As Integer
    Public p_ServerPortString As String = ""
    Public p_TimeOut As Integer
    Public p_TimeOut_RecStop As Integer
    Public p_Retry As Integer
    Public p_IPAddress As String

    Public p_Measure As clsMeasure
    Public p_Server As clsTCPServer
    Public p_progressFrm As frmProgress

    'INIファイルの定義
    Public p_Type() As clsType
    Public p_Compoway() As clsCompowayIni
    Public p_ActiveCompoway As Integer
    Public p_ActiveName As String = ""
    Public p_ActiveVarsion As String = ""

    'ComSettings.iniのデバイス
    Public p_Device_Tmp() As clsDevice
    Public p_ComSettingCnt As Integer

    '接続中のデバイス（p_Device と p_Network は同じ順）
    Public p_Device() As clsDevice
    Public p_Network() As clsNetwork
    Public p_DeviceCnt As Integer
    Public p_DeviceKindCnt As Integer
    Public p_DeviceTable() As Byte

    Public p_hWnd As IntPtr

End Module
