' Loads the logger's settings from Setting.ini beside the executable into the public module
' fields, picks the UI language, and writes the fields back on exit. fncAppInit runs first. It
' resets every field to a default, overlays values read through GetIni, chooses a culture from
' marker files or a per-user Language.ini, and then copies ComSettings.ini from the loaded ESM
' path. fncAppExit calls fncSetInitData, which deletes the settings file and rewrites every key
' from the fields, so changes made to them while the program runs are saved. Reads and writes both
' go through the Win32 private-profile functions declared here.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO

Module mduCommon

    'INIファイル設定項目
    Private Const C_INI_SETTING As String = "Setting.ini"
    ''' <summary>
    ''' Reader and writer share these section and key names, so changing one string moves the key
    ''' for both load and save, and an existing file keeps its old key until it is rewritten.
    ''' </summary>
    Private Const C_INI_SETTING_SEC_SETTING As String = "SETTING"
    Private Const C_INI_SETTING_KEY_SAVEFOLDER As String = "SAVE_FOLDER"
    Private Const C_INI_SETTING_KEY_ESMPATH As String = "ESM_PATH"
    Private Const C_INI_SETTING_KEY_SAMPLE As String = "SAMPLING"
    Private Const C_INI_SETTING_KEY_OUTSAMPLE As String = "FILE_OUTPUT"
    Private Const C_INI_SETTING_KEY_OUTPUTMODE As String = "OUTPUT_MODE"
    Private Const C_INI_SETTING_KET_OUTPUTALARM As String = "OUTPUT_ALARM_CHECK"
    Private Const C_INI_SETTING_KEY_SERVERPORT As String = "SERVER_PORT"
    Private Const C_INI_SETTING_KEY_RECFOLDER As String = "REC_FODER_CHECK"

    Private Const C_INI_SETTING_SEC_FILENAME As String = "FILE_NAME"
    Private Const C_INI_SETTING_KEY_USERSTRING As String = "USER_STRING"
    Private Const C_INI_SETTING_KEY_USERSTRING2 As String = "USER_STRING2"
    Private Const C_INI_SETTING_KEY_STARTNO As String = "START_NO"
    Private Const C_INI_SETTING_KEY_STARTTIMEFORMAT As String = "START_TIME_FORMAT"
    Private Const C_INI_SETTING_KEY_ENDTIMEFORMAT As String = "END_TIME_FORMAT"

    Private Const C_INI_SETTING_KEY_USERSTRING2_CHECK As String = "USER_STRING2_CHECK"
    Private Const C_INI_SETTING_KEY_NO_CHECK As String = "NO_CHECK"
    Private Const C_INI_SETTING_KEY_STARTTIME_CHECK As String = "START_TIME_CHECK"
    Private Const C_INI_SETTING_KEY_ENDTIME_CHECK As String = "END_TIME_CHECK"

    Private Const C_INI_SETTING_SEC_PROGRAM As String = "PROGRAM"
    Private Const C_INI_SETTING_KEY_PROGRAMCHECKED As String = "PROGRAM_CHECKED"
    Private Const C_INI_SETTING_KEY_PROGRAMACTION As String = "PROGRAM_ACTION"
    Private Const C_INI_SETTING_KEY_LOGSTARTTIMEH As String = "LOG_START_TIME_H"
    Private Const C_INI_SETTING_KEY_LOGSTARTTIMEM As String = "LOG_START_TIME_M"
    Private Const C_INI_SETTING_KEY_LOGTERMH As String = "LOG_TERM_H"
    Private Const C_INI_SETTING_KEY_LOGTERMM As String = "LOG_TERM_M"

    ''' <summary>
    ''' These three keys have no section constant of their own; both fncGetInitData and
    ''' fncSetInitData read and write them while the PROGRAM section is still selected.
    ''' </summary>
    Private Const C_INI_SETTING_KEY_ERRVAL_STR As String = "ERRVAL_STR"
    Private Const C_INI_SETTING_KEY_NONVAL_STR As String = "NONVAL_STR"
    Private Const C_INI_SETTING_KEY_HERRVAL_STR As String = "HERRVAL_STR"

    ''' <summary>
    ''' REC_NO is the only key in this section; when it is blank on load, the number is rebuilt from
    ''' folder names instead.
    ''' </summary>
    Private Const C_INI_SETTING_SEC_REC_FOLDER As String = "REC_FOLDER"
    Private Const C_INI_SETTING_KEY_REC_NO As String = "REC_NO"

    'INIファイルデフォルト値
    Private Const C_DEF_FOLDER_LOG As String = "Log"
    ''' <summary>
    ''' This is appended straight onto the Program Files path, which is why it starts with a
    ''' backslash.
    ''' </summary>
    Private Const C_DEF_ESM_PATH As String = "\OMRON\Wave Inspire ES\ESM"

    Private Const C_DEF_SAMPLE As Integer = 6
    Private Const C_DEF_OUTSAMPLE As Integer = 4

    Private Const C_DEF_OUTPUTMODE As Integer = 1
    ''' <summary>
    ''' This default port is kept only until a SERVER_PORT value that parses as an integer is found.
    ''' </summary>
    Private Const C_DEF_SERVERPORT As Integer = 9024

    Private Const C_DEF_USERSTRING As String = "LogData"
    Public Const C_ESM_NAME As String = "ES Master"

    Public Const C_DEF_FOLDER_MYESM As String = "ESM"
    Public Const C_DEF_FILENAME_ESM As String = "ESMaster.exe"
    Private Const C_DEF_FILE_COMSETTINGS As String = "ComSettings.ini"

    'デフォルト設定文字列
    Private Const C_DEF_ERRVAL_STR As String = "ERROR"
    ''' <summary>
    ''' These replace the file values only when the file value is non-empty, unlike most string
    ''' settings.
    ''' </summary>
    Private Const C_DEF_NONVAL_STR As String = "-----"
    Private Const C_DEF_HERRVAL_STR As String = "*****"

    'Language.iniファイル情報
    'フォルダ名
    Private Const C_FOLDER_OMRON As String = "OMRON"
    ''' <summary>
    ''' fncGetLanguage joins these under the roaming application-data folder to build the
    ''' Language.ini path.
    ''' </summary>
    Private Const C_FOLDER_WIPES As String = "WaveInsES"
    Private Const C_FILE_WIP_LANGUAGE As String = "Language.ini"

    'INI設定値
    Public p_SaveFolder As String
    ''' <summary>
    ''' These public fields are the in-memory copy of Setting.ini. fncGetInitData resets and fills
    ''' them, fncSetInitData saves them, and any module can change them in between.
    ''' </summary>
    Public p_ESMPath As String

    Public p_Smpl As Integer
    Public p_OutSmpl As Integer
    Public p_OutMode As EN_OUTMODE
    Public p_OutAlarm_Checked As Boolean
    Public p_ServerPort As Integer

    Public p_RecFolde_Checked As Boolean

    Public p_No_Checked As Boolean
    Public p_UserString2_Checked As Boolean

    Public p_StartTime_Checked As Boolean
    Public p_EndTime_Checked As Boolean

    Public p_UserString As String
    Public p_UserString2 As String

    Public p_StartNo As Integer
    Public p_StartTimeFormat As Integer
    Public p_EndTimeFormat As Integer

    Public p_ProgramChecked As Boolean
    'Ver.1.2.3.0
    Public p_ProgramAction As EN_PROGRAM_MODE
    Public p_LogStartTimeH As Integer
    Public p_LogStartTimeM As Integer
    Public p_LogTermH As Integer
    Public p_LogTermM As Integer

    Public p_ErrValStr As String
    Public p_NonValStr As String
    Public p_HErrValStr As String
    ''' <summary>
    ''' This is the next record folder number. If REC_NO is blank on load, fncSearchRecNo derives it
    ''' from the folder names under p_SaveFolder.
    ''' </summary>
    Public p_RecNo As Integer

    '保存フォルダ出力モード
    Public Enum EN_OUTMODE
        ''' <summary>
        ''' The file stores the numeric value, because CStr on an enum writes its number. On load
        ''' that number is read with Integer.TryParse and passed through CType, which accepts any
        ''' integer.
        ''' </summary>
        NORMAL = 0
        PARTITION = 1
    End Enum

    '言語
    Public Enum EN_LANGUAGE
        ''' <summary>
        ''' JPN is the result when no marker file exists and Language.ini gives neither "1" nor "2".
        ''' </summary>
        JPN
        ENG
        ZH_CHS
    End Enum

    'Ver.1.2.3.0 EN_PROGRAM_MODE
    Public Enum EN_PROGRAM_MODE
        ''' <summary>
        ''' PROGRAM_ACTION holds this as its number and is read back the same way as EN_OUTMODE.
        ''' </summary>
        TIMER_DAY = 0
        TIMER_TIME = 1
        ALARM = 2
    End Enum

    ''' <summary>
    ''' Writing goes through the ANSI entry point while reading uses CharSet.Auto. The strings are
    ''' passed in only (LPStr), with no copy back, so multi-byte values are written whole.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "Kernel32.dll" Alias "WritePrivateProfileStringA" ( _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Copies at most nSize characters, including the terminating null, into lpReturnedString;
    ''' lpDefault is returned when the key is absent.
    ''' </summary>
    <DllImport("Kernel32.dll", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function GetPrivateProfileString( _
                 <MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, _
                 <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
                 <MarshalAs(UnmanagedType.LPTStr)> ByVal lpDefault As String, _
                 <MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As StringBuilder, _
                 ByVal nSize As UInteger, _
                 <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Loads the settings first, so that p_ESMPath is ready for the ComSettings copy, then sets the
    ''' language. It returns the load result, and False means the settings file threw partway
    ''' through reading.
    ''' </summary>
    Public Function fncAppInit() As Boolean

        Dim bRet As Boolean = False
        ' The marker files are looked up in the application base directory, not the working
        ' directory.
        Dim strAppPath As String = AppDomain.CurrentDomain.BaseDirectory

        ' The language is chosen even when loading fails, so the UI culture is always set.
        bRet = fncGetInitData()

        'Ver1.1.6a
        '多言語対応 言語ファイルが有る場合、その言語に変更する
        If System.IO.File.Exists(System.IO.Path.Combine(strAppPath, "LANG_JA")) Then
            My.Settings.WIP_LANGUAGE = EN_LANGUAGE.JPN
        ElseIf System.IO.File.Exists(System.IO.Path.Combine(strAppPath, "LANG_EN")) Then
            My.Settings.WIP_LANGUAGE = EN_LANGUAGE.ENG
        ElseIf System.IO.File.Exists(System.IO.Path.Combine(strAppPath, "LANG_ZH-CHS")) Then
            My.Settings.WIP_LANGUAGE = EN_LANGUAGE.ZH_CHS
        Else
            ' Without a marker file, the choice falls back to the per-user Language.ini, or to
            ' JPN.
            My.Settings.WIP_LANGUAGE = fncGetLanguage()
        End If

        If My.Settings.WIP_LANGUAGE = EN_LANGUAGE.JPN Then
            My.Application.ChangeUICulture("ja")
        ElseIf My.Settings.WIP_LANGUAGE = EN_LANGUAGE.ENG Then
            My.Application.ChangeUICulture("en")
        ElseIf My.Settings.WIP_LANGUAGE = EN_LANGUAGE.ZH_CHS Then
            My.Application.ChangeUICulture("zh-CHS")
        Else
            ' An empty culture name selects the invariant culture; this branch is reached only if
            ' the stored setting matches no enum member.
            My.Application.ChangeUICulture("")
        End If

        ' The copy is skipped after a failed load, because p_ESMPath may not hold the configured
        ' path then.
        If bRet = True Then
            'ComSettings.ini の複製（Ver 1.1.1)
            CopyComSettingsFile()
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Returns False if saving threw; fncSetInitData has already shown the error by then.
    ''' </summary>
    Public Function fncAppExit() As Boolean
        Dim bRet As Boolean = False

        bRet = fncSetInitData()

        Return bRet
    End Function


    ''' <summary>
    ''' ComSettings.ini の複製（Ver 1.1.1)
    ''' </summary>
    Private Sub CopyComSettingsFile()

        ' Overwrites the app's own ESM\ComSettings.ini with the one in the ESM install folder. It
        ' does so only when the source file and the target folder both exist, and it does not
        ' create the folder.
        Dim strESMDirectory As String
        Dim strESMComSettingsFile As String
        Dim strLoggerComSettingsFile As String

        ' The target folder and file are built from the application directory, while the source
        ' comes from the loaded p_ESMPath.
        strESMDirectory = My.Application.Info.DirectoryPath & "\ESM"
        strESMComSettingsFile = mduCommon.p_ESMPath & "\ComSettings.ini"
        strLoggerComSettingsFile = My.Application.Info.DirectoryPath & "\ESM\ComSettings.ini"
        ' Any copy error, such as a locked or read-only file, is ignored, leaving the previous
        ' copy in place.
        Try
            If File.Exists(strESMComSettingsFile) Then
                If Directory.Exists(strESMDirectory) Then
                    System.IO.File.Copy(strESMComSettingsFile, strLoggerComSettingsFile, True)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every field is reset to its default before the file is read. A file that is missing or was
    ''' deleted therefore yields defaults and still returns True. Numeric and boolean keys keep
    ''' their defaults when the text does not parse, while plain string keys take the file text as
    ''' is.
    ''' </summary>
    Public Function fncGetInitData() As Boolean
        '------------------------------------------------------------------------------
        '[機能]初期化ファイルからの初期値取得
        '[引数]なし
        '[戻値]True:成功 False:失敗
        '------------------------------------------------------------------------------
        Dim bRet As Boolean = True
        Dim strInifile As String
        Dim strIniSection As String
        Dim strIniKey As String
        Dim strIniValue As String
        Dim o As Object = Nothing

        'Iniファイル名の指定
        strInifile = My.Application.Info.DirectoryPath & "\" & C_INI_SETTING
        ' This default is set before the file check, so it survives only when Setting.ini is
        ' absent; with the file present, ESM_PATH replaces it even when blank.
        p_ESMPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & C_DEF_ESM_PATH

        '各設定項目のデフォルト
        p_SaveFolder = ""
        p_Smpl = C_DEF_SAMPLE
        p_OutSmpl = C_DEF_OUTSAMPLE

        p_OutMode = mduCommon.EN_OUTMODE.PARTITION
        p_OutAlarm_Checked = True
        p_ServerPort = C_DEF_SERVERPORT
        p_RecFolde_Checked = True

        p_UserString = C_DEF_USERSTRING
        p_No_Checked = False
        p_StartNo = 1
        p_UserString2_Checked = False
        p_UserString2 = ""

        p_StartTime_Checked = True
        p_EndTime_Checked = True
        p_StartTimeFormat = 0
        p_EndTimeFormat = 0

        p_ProgramChecked = False
        'Ver.1.2.3.0
        p_ProgramAction = EN_PROGRAM_MODE.TIMER_DAY
        p_LogStartTimeH = 0
        p_LogStartTimeM = 0
        p_LogTermH = 0
        p_LogTermM = 10

        p_ErrValStr = C_DEF_ERRVAL_STR
        p_NonValStr = C_DEF_NONVAL_STR
        p_HErrValStr = C_DEF_HERRVAL_STR
        p_RecNo = 1

        ' With no file, the defaults stand and bRet stays True.
        If File.Exists(strInifile) Then
            Try
                strIniSection = C_INI_SETTING_SEC_SETTING

                strIniKey = C_INI_SETTING_KEY_ESMPATH
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                ' GetIni returns "" for a missing key, so a file without ESM_PATH leaves p_ESMPath
                ' empty.
                p_ESMPath = strIniValue

                strIniKey = C_INI_SETTING_KEY_SAVEFOLDER
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                ' p_SaveFolder defaults to empty as well, so an empty save folder is a normal
                ' state here.
                p_SaveFolder = strIniValue

                strIniKey = C_INI_SETTING_KEY_SAMPLE
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                ' For example, "10" sets p_Smpl to 10, while "abc" or a blank value leaves it at
                ' 6.
                If Integer.TryParse(strIniValue, o) = True Then p_Smpl = o

                strIniKey = C_INI_SETTING_KEY_OUTSAMPLE
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_OutSmpl = o

                strIniKey = C_INI_SETTING_KEY_OUTPUTMODE
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_OutMode = CType(o, mduCommon.EN_OUTMODE)

                strIniKey = C_INI_SETTING_KET_OUTPUTALARM
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                ' Boolean.TryParse accepts "True" and "False" in any letter case, which matches
                ' what CStr writes in fncSetInitData.
                If Boolean.TryParse(strIniValue, o) = True Then p_OutAlarm_Checked = o

                strIniKey = C_INI_SETTING_KEY_SERVERPORT
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_ServerPort = o

                strIniKey = C_INI_SETTING_KEY_RECFOLDER
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Boolean.TryParse(strIniValue, o) = True Then p_RecFolde_Checked = o


                strIniSection = C_INI_SETTING_SEC_FILENAME
                strIniKey = C_INI_SETTING_KEY_USERSTRING
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                ' USER_STRING has a non-empty default, but a present file with the key missing
                ' still replaces it with "".
                p_UserString = strIniValue

                strIniKey = C_INI_SETTING_KEY_NO_CHECK
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Boolean.TryParse(strIniValue, o) = True Then p_No_Checked = o

                strIniKey = C_INI_SETTING_KEY_STARTNO
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_StartNo = o

                strIniKey = C_INI_SETTING_KEY_USERSTRING2_CHECK
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Boolean.TryParse(strIniValue, o) = True Then p_UserString2_Checked = o

                strIniKey = C_INI_SETTING_KEY_USERSTRING2
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                p_UserString2 = strIniValue

                strIniKey = C_INI_SETTING_KEY_STARTTIME_CHECK
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Boolean.TryParse(strIniValue, o) = True Then p_StartTime_Checked = o

                strIniKey = C_INI_SETTING_KEY_ENDTIME_CHECK
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Boolean.TryParse(strIniValue, o) = True Then p_EndTime_Checked = o

                strIniKey = C_INI_SETTING_KEY_STARTTIMEFORMAT
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_StartTimeFormat = o

                strIniKey = C_INI_SETTING_KEY_ENDTIMEFORMAT
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_EndTimeFormat = o


                strIniSection = C_INI_SETTING_SEC_PROGRAM

                strIniKey = C_INI_SETTING_KEY_PROGRAMCHECKED
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Boolean.TryParse(strIniValue, o) = True Then p_ProgramChecked = o

                strIniKey = C_INI_SETTING_KEY_PROGRAMACTION
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                'Ver.1.2.3.0
                If Integer.TryParse(strIniValue, o) = True Then p_ProgramAction = CType(o, mduCommon.EN_PROGRAM_MODE)

                strIniKey = C_INI_SETTING_KEY_LOGSTARTTIMEH
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_LogStartTimeH = o

                strIniKey = C_INI_SETTING_KEY_LOGSTARTTIMEM
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_LogStartTimeM = o

                strIniKey = C_INI_SETTING_KEY_LOGTERMH
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_LogTermH = o

                strIniKey = C_INI_SETTING_KEY_LOGTERMM
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If Integer.TryParse(strIniValue, o) = True Then p_LogTermM = o


                strIniKey = C_INI_SETTING_KEY_ERRVAL_STR
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                ' A blank value is skipped, so these three strings never load as empty.
                If strIniValue <> "" Then p_ErrValStr = strIniValue

                strIniKey = C_INI_SETTING_KEY_NONVAL_STR
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If strIniValue <> "" Then p_NonValStr = strIniValue

                strIniKey = C_INI_SETTING_KEY_HERRVAL_STR
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                If strIniValue <> "" Then p_HErrValStr = strIniValue


                strIniSection = C_INI_SETTING_SEC_REC_FOLDER

                strIniKey = C_INI_SETTING_KEY_REC_NO
                strIniValue = GetIni(strInifile, strIniSection, strIniKey)
                ' A blank REC_NO triggers a folder scan, while a value that does not parse keeps
                ' the default of 1.
                If strIniValue <> "" Then
                    If Integer.TryParse(strIniValue, o) = True Then p_RecNo = o
                Else
                    'RecNoが保存されていなかれば、保存フォルダから検索
                    p_RecNo = fncSearchRecNo()
                End If

            Catch ex As Exception
                ' A throw stops reading at that key; fields not reached yet keep their defaults,
                ' and the caller gets False.
                bRet = False
            End Try
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Derives the next record number from subfolders of p_SaveFolder whose names end in eight
    ''' digits, one separator character and three digits. It returns the last number found plus one.
    ''' If the folder is missing or unreadable, it returns 1.
    ''' </summary>
    Private Function fncSearchRecNo() As Integer
        'Ver1.2.0a 追加
        Dim strMydir() As String
        Dim iNoTemp As Integer
        Dim i As Integer
        Dim iDayNo As Integer
        Dim pm As System.Text.RegularExpressions.Match

        iNoTemp = 1

        Try
            Dim strDtn As String
            strDtn = "*.*"

            ' An empty or missing p_SaveFolder makes this throw, which gives the result 1.
            strMydir = Directory.GetDirectories(p_SaveFolder, strDtn)

            ' An ordinal-style sort places the highest eight-digit prefix last, so the backward
            ' loop meets the newest match first.
            Array.Sort(strMydir)

            Dim iNoCheck As Integer
            ' If no folder matches, the loop ends with i = -1 and iNoTemp still 1, so the result
            ' is 2.
            For i = strMydir.Length - 1 To 0 Step -1
                pm = Regex.Match(strMydir(i), "[0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9].[0-9][0-9][0-9]$")
                If pm.Success = True Then
                    ' The part after the first "." is the three-digit number; for example, a name
                    ' ending in ".004" gives 4 and a final result of 5.
                    iNoTemp = Integer.Parse(pm.Value.Split(".")(1))
                    Exit For
                End If
            Next

            '999に達していたら再度検索
            If iNoTemp = 999 Then
                ' When the newest number is 999, the scan continues downward from that same
                ' folder. It looks for a number below 998, for example 010, which gives 11; if
                ' none is found, 999 stays and the result is 1000.
                For iDayNo = i To 0 Step -1
                    pm = Regex.Match(strMydir(iDayNo), "[0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9].[0-9][0-9][0-9]$")
                    If pm.Success = True Then
                        iNoCheck = Integer.Parse(pm.Value.Split(".")(1))
                        If iNoCheck < iNoTemp - 1 Then
                            iNoTemp = iNoCheck
                            Exit For
                        End If
                    End If
                Next iDayNo
            End If

            ' The stored value is the next number to use, not the last one used.
            iNoTemp = iNoTemp + 1

        Catch ex As Exception
            ' Any failure, such as an access error, resets the number to 1.
            iNoTemp = 1
        End Try

        Return iNoTemp
    End Function

    ''' <summary>
    ''' Rebuilds Setting.ini from scratch out of the current fields. Keys that are not written here
    ''' disappear from the file. Section order and membership match fncGetInitData, so a saved file
    ''' loads back into the same fields.
    ''' </summary>
    Public Function fncSetInitData() As Boolean
        '------------------------------------------------------------------------------
        '[機能]初期化ファイルへの書込み
        '[引数]なし
        '[戻値]True:成功 False:失敗
        '------------------------------------------------------------------------------
        Dim bRet As Boolean = False
        Dim strInifile As String
        Dim strIniSection As String
        Dim strIniKey As String
        Dim strIniValue As String

        'Iniファイル名の指定
        strInifile = My.Application.Info.DirectoryPath & "\" & C_INI_SETTING

        Try
            'INIファイルが有れば、削除して新規に書き込み
            If File.Exists(strInifile) Then
                ' Deleting first drops stale keys; WritePrivateProfileString creates the file
                ' again on the first PutIni.
                File.Delete(strInifile)
            End If

            ' PutIni ignores the API return value, so a write that fails without throwing still
            ' leads to True.
            strIniSection = C_INI_SETTING_SEC_SETTING

            strIniKey = C_INI_SETTING_KEY_ESMPATH
            strIniValue = p_ESMPath
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_SAVEFOLDER
            strIniValue = p_SaveFolder
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_SAMPLE
            strIniValue = CStr(p_Smpl)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_OUTSAMPLE
            strIniValue = CStr(p_OutSmpl)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_OUTPUTMODE
            strIniValue = CStr(p_OutMode)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KET_OUTPUTALARM
            strIniValue = CStr(p_OutAlarm_Checked)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_SERVERPORT
            strIniValue = CStr(p_ServerPort)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_RECFOLDER
            strIniValue = CStr(p_RecFolde_Checked)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniSection = C_INI_SETTING_SEC_FILENAME
            strIniKey = C_INI_SETTING_KEY_USERSTRING
            strIniValue = p_UserString
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_NO_CHECK
            strIniValue = CStr(p_No_Checked)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_STARTNO
            strIniValue = CStr(p_StartNo)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_USERSTRING2_CHECK
            strIniValue = CStr(p_UserString2_Checked)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_USERSTRING2
            strIniValue = p_UserString2
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_STARTTIME_CHECK
            strIniValue = CStr(p_StartTime_Checked)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_ENDTIME_CHECK
            strIniValue = CStr(p_EndTime_Checked)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_STARTTIMEFORMAT
            strIniValue = CStr(p_StartTimeFormat)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_ENDTIMEFORMAT
            strIniValue = CStr(p_EndTimeFormat)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniSection = C_INI_SETTING_SEC_PROGRAM

            strIniKey = C_INI_SETTING_KEY_PROGRAMCHECKED
            strIniValue = CStr(p_ProgramChecked)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_PROGRAMACTION
            'Ver.1.2.3.0
            strIniValue = CStr(p_ProgramAction)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_LOGSTARTTIMEH
            strIniValue = CStr(p_LogStartTimeH)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_LOGSTARTTIMEM
            strIniValue = CStr(p_LogStartTimeM)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_LOGTERMH
            strIniValue = CStr(p_LogTermH)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_LOGTERMM
            strIniValue = CStr(p_LogTermM)
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)


            ' These three are written under PROGRAM because that section is still selected, which
            ' matches where fncGetInitData reads them.
            strIniKey = C_INI_SETTING_KEY_ERRVAL_STR
            strIniValue = p_ErrValStr
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_NONVAL_STR
            strIniValue = p_NonValStr
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniKey = C_INI_SETTING_KEY_HERRVAL_STR
            strIniValue = p_HErrValStr
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            strIniSection = C_INI_SETTING_SEC_REC_FOLDER

            strIniKey = C_INI_SETTING_KEY_REC_NO
            ' The integer is converted to its decimal text implicitly on assignment.
            strIniValue = p_RecNo
            PutIni(strInifile, strIniSection, strIniKey, strIniValue)

            bRet = True
        Catch ex As Exception
            ' A failure stops writing midway and can leave a partial file, since the old file was
            ' already deleted.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Reads one value into a 256-character buffer, so longer values come back cut to 255
    ''' characters. A missing key or file returns "", because the default passed to the API is
    ''' empty.
    ''' </summary>
    Private Function GetIni(ByVal strIniPath As String, _
            Optional ByVal strSection As String = Nothing, _
            Optional ByVal strKey As String = Nothing) As String
        '------------------------------------------------------------------------------
        '[機能]初期化ファイルからの取得
        '[引数]
        'strIniPath :Iniファイル名
        'strSection :Iniファイルのセクション 指定なしの場合、すべて取得する
        'strKey     :Iniファイルのキー 指定なしの場合、すべて取得する
        '[戻値]取得した文字列
        '------------------------------------------------------------------------------
        Dim Ret As String = Space(1000)
        ' The capacity is passed as nSize, so the API never writes past the buffer.
        Dim sb As New StringBuilder(256)
        GetPrivateProfileString(strSection, strKey, "", sb, Convert.ToUInt32(sb.Capacity), strIniPath)
        Ret = sb.ToString
        Return Ret
    End Function

    ''' <summary>
    ''' Writes one key, creating the file or section if needed; strings go through the ANSI entry
    ''' point declared above.
    ''' </summary>
    Private Sub PutIni(ByVal strIniPath As String, _
            ByVal strSection As String, _
            ByVal strKey As String, _
            ByVal strVal As String)
        '------------------------------------------------------------------------------
        '[機能]初期化ファイルへの書込み
        '[引数]
        'strIniPath :Iniファイル名
        'strSection :Iniファイルのセクション
        'strKey     :Iniファイルのキー
        'strVal     :書込み文字列
        '[戻値]無し
        '------------------------------------------------------------------------------
        WritePrivateProfileString(strSection, strKey, strVal, strIniPath)
    End Sub


    ''' <summary>
    ''' Reads SelectLang from the Language section of the per-user Language.ini. "1" gives ENG, "2"
    ''' gives ZH_CHS, and any other value, or no file, gives JPN.
    ''' </summary>
    Function fncGetLanguage() As EN_LANGUAGE
        Dim retLang As EN_LANGUAGE = EN_LANGUAGE.JPN

        Dim ApData As String
        Dim strLangFilePath As String
        ' The path is per user, so different Windows accounts can get different languages.
        ApData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

        'Language.iniファイルパス取得
        strLangFilePath = ApData & "\" & C_FOLDER_OMRON & "\" & C_FOLDER_WIPES & "\" & C_FILE_WIP_LANGUAGE

        'ファイルが存在している場合1文字列読込
        If Dir(strLangFilePath) <> "" Then
            Dim myStr As String
            ' The comparison is exact text, so " 1" or "01" falls through to JPN.
            myStr = GetIni(strLangFilePath, "Language", "SelectLang")
            '言語設定読込（1の場合はEN、2の場合はZH-CHS)
            Select Case myStr
                Case "1"
                    retLang = EN_LANGUAGE.ENG

                Case "2"
                    retLang = EN_LANGUAGE.ZH_CHS

                Case Else
                    ' nop

            End Select
        End If

        Return retLang
    End Function

End Module
