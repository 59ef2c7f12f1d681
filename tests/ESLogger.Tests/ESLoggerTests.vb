Imports System.Globalization
Imports System.Threading
Imports ESLogger

''' <summary>
''' ESLogger's start, its Setting.ini, the recording-folder number, the language choice and
''' TextBoxEx. mduCommon reads and writes Setting.ini and the marker files in the program's folder,
''' which here is the test output folder (see xunit.runner.json: no shadow copy, one test at a time).
''' </summary>
Public Class ESLoggerTests
    Implements IDisposable

    ''' <summary>
    ''' This is the program's folder, where mduCommon looks for Setting.ini, the LANG_ marker files
    ''' and the ESM folder.
    ''' </summary>
    Private ReadOnly m_AppDir As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' A GUID makes the temporary folder unique for each test instance.
    ''' </summary>
    Private ReadOnly m_Temp As String = Path.Combine(Path.GetTempPath(), "ESLoggerTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The UI culture and the XDG_CONFIG_HOME value are saved here so Dispose can restore them,
    ''' since fncAppInit changes the culture and the constructor changes the variable.
    ''' </summary>
    Private ReadOnly m_Culture As CultureInfo = Thread.CurrentThread.CurrentUICulture
    Private ReadOnly m_Xdg As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Public Sub New()
        Directory.CreateDirectory(m_Temp)
        ' The suite's Language.ini is looked for under the user's application data: point that here.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(m_Temp, "config"))
        ' Cleaning at start as well as at the end means files left by an earlier run cannot affect
        ' this one.
        CleanAppDir()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanAppDir()
        Directory.Delete(m_Temp, True)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_Xdg)
        Thread.CurrentThread.CurrentUICulture = m_Culture
    End Sub

    ''' <summary>
    ''' File.Delete raises no error when a file is missing, so this works whether or not a test
    ''' created these files.
    ''' </summary>
    Private Sub CleanAppDir()
        For Each f As String In {"Setting.ini", "LANG_JA", "LANG_EN", "LANG_ZH-CHS"}
            File.Delete(Path.Combine(m_AppDir, f))
        Next
        If Directory.Exists(Path.Combine(m_AppDir, "ESM")) Then Directory.Delete(Path.Combine(m_AppDir, "ESM"), True)
    End Sub

    Private Sub WriteSettingIni(ByVal ParamArray lines() As String)
        ' The lines are joined with CRLF and end with one more CRLF. ("[A]", "B=1") becomes "[A]"
        ' CRLF "B=1" CRLF, the exact form the final assertion of the first test compares against.
        File.WriteAllText(Path.Combine(m_AppDir, "Setting.ini"), String.Join(vbCrLf, lines) & vbCrLf)
    End Sub

    <Fact>
    Public Sub MainWindowShowsTheLoadedSettingsAndWritesThemBackOnClose()
        Dim esm As String = Path.Combine(m_Temp, "esm")
        Directory.CreateDirectory(esm)
        ' A ComSettings.ini is written in the ESM folder named by ESM_PATH. The assertion inside
        ' the form block then expects a copy of it in the program's ESM folder.
        File.WriteAllText(Path.Combine(esm, "ComSettings.ini"), "[COM]" & vbCrLf)
        Directory.CreateDirectory(Path.Combine(m_AppDir, "ESM"))
        WriteSettingIni("[SETTING]", "ESM_PATH=" & esm, "SAMPLING=3", "SERVER_PORT=9124", "[FILE_NAME]", "USER_STRING=MyLog", "[REC_FOLDER]", "REC_NO=7")
        ' A failed load would show a modal message; make sure the INI calls work first.
        Assert.True(mduCommon.fncGetInitData())

        Using frm As New frmMain()
            frm.Show()
            ' Line breaks are removed because TextBoxEx inserts CRLFs when it wraps, and a wrap
            ' could fall inside a value such as 9124.
            Dim shown As String = frm.txtSettings.Text.Replace(vbCrLf, "")
            Assert.Contains("9124", shown)
            Assert.Contains("MyLog", shown)
            Assert.True(File.Exists(Path.Combine(m_AppDir, "ESM", "ComSettings.ini")))
            frm.Close()
        End Using

        Dim saved As String = File.ReadAllText(Path.Combine(m_AppDir, "Setting.ini"))
        Assert.Contains("SERVER_PORT=9124", saved)
        Assert.Contains("USER_STRING=MyLog", saved)
        ' FILE_OUTPUT was not in the file that was read, so its default of 4 (the p_OutSmpl
        ' default shown in the missing-file test) is written back.
        Assert.Contains("FILE_OUTPUT=4", saved)
        Assert.Contains("REC_NO=7", saved)

        ' A start that could not read the settings leaves Setting.ini as it was.
        Using frm As New frmMain()
            frm.Show()
            ' m_blnInit is forced to False after loading, so FormClosed skips fncAppExit.
            ' Setting.ini must then remain exactly as it is rewritten on the next line.
            GetType(frmMain).GetField("m_blnInit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, False)
            WriteSettingIni("[FILE_NAME]", "USER_STRING=Kept")
            frm.Close()
        End Using
        Assert.Equal("[FILE_NAME]" & vbCrLf & "USER_STRING=Kept" & vbCrLf, File.ReadAllText(Path.Combine(m_AppDir, "Setting.ini")))
    End Sub

    <Fact>
    Public Sub SettingsSavedByAppExitAreReadBackByAppInit()
        Assert.True(mduCommon.fncAppInit())
        ' A path containing a space checks that values with spaces are written and read back
        ' whole.
        p_ESMPath = "C:\Program Files\ESM" : p_SaveFolder = Path.Combine(m_Temp, "save")
        p_Smpl = 2 : p_OutSmpl = 3 : p_OutMode = mduCommon.EN_OUTMODE.NORMAL : p_OutAlarm_Checked = False
        p_ServerPort = 9124 : p_RecFolde_Checked = False
        p_UserString = "Line 1" : p_No_Checked = True : p_StartNo = 12 : p_UserString2_Checked = True : p_UserString2 = "B"
        p_StartTime_Checked = False : p_EndTime_Checked = False : p_StartTimeFormat = 1 : p_EndTimeFormat = 2
        p_ProgramChecked = True : p_ProgramAction = mduCommon.EN_PROGRAM_MODE.ALARM
        p_LogStartTimeH = 8 : p_LogStartTimeM = 30 : p_LogTermH = 2 : p_LogTermM = 45
        p_ErrValStr = "E" : p_NonValStr = "N" : p_HErrValStr = "H" : p_RecNo = 42
        Assert.True(mduCommon.fncAppExit())

        Assert.True(mduCommon.fncAppInit())
        Assert.Equal("C:\Program Files\ESM", p_ESMPath)
        Assert.Equal(Path.Combine(m_Temp, "save"), p_SaveFolder)
        ' The arrays are compared element by element, so their order must match the values set
        ' above.
        Assert.Equal({2, 3, 9124, 12, 1, 2, 8, 30, 2, 45, 42}, {p_Smpl, p_OutSmpl, p_ServerPort, p_StartNo, p_StartTimeFormat, p_EndTimeFormat, p_LogStartTimeH, p_LogStartTimeM, p_LogTermH, p_LogTermM, p_RecNo})
        Assert.Equal(mduCommon.EN_OUTMODE.NORMAL, p_OutMode)
        Assert.Equal(mduCommon.EN_PROGRAM_MODE.ALARM, p_ProgramAction)
        Assert.Equal({False, False, True, True, False, False, True}, {p_OutAlarm_Checked, p_RecFolde_Checked, p_No_Checked, p_UserString2_Checked, p_StartTime_Checked, p_EndTime_Checked, p_ProgramChecked})
        Assert.Equal({"Line 1", "B", "E", "N", "H"}, {p_UserString, p_UserString2, p_ErrValStr, p_NonValStr, p_HErrValStr})
    End Sub

    <Fact>
    Public Sub JapaneseValuesAreSavedWholeAndReadBack()
        Assert.True(mduCommon.fncAppInit())
        ' Japanese text checks that saving and reading keep each character whole, with neither cut
        ' nor changed.
        p_UserString = "測定" : p_ErrValStr = "エラー値" : p_RecNo = 42
        Assert.True(mduCommon.fncAppExit())

        Assert.True(mduCommon.fncAppInit())
        Assert.Equal({"測定", "エラー値"}, {p_UserString, p_ErrValStr})
        Assert.Equal(42, p_RecNo)
    End Sub

    <Fact>
    Public Sub MissingSettingIniGivesTheDefaults()
        ' Non-default values are set first, so the assertions prove that fncAppInit assigns the
        ' defaults rather than leaving old values in place.
        p_Smpl = 99 : p_ServerPort = 1 : p_UserString = "x" : p_OutMode = mduCommon.EN_OUTMODE.NORMAL

        Assert.True(mduCommon.fncAppInit())

        Assert.Equal({6, 4, 9024, 1, 0, 10, 1}, {p_Smpl, p_OutSmpl, p_ServerPort, p_StartNo, p_LogStartTimeH, p_LogTermM, p_RecNo})
        Assert.Equal(mduCommon.EN_OUTMODE.PARTITION, p_OutMode)
        Assert.Equal(mduCommon.EN_PROGRAM_MODE.TIMER_DAY, p_ProgramAction)
        Assert.Equal({"", "LogData", "", "ERROR", "-----", "*****"}, {p_SaveFolder, p_UserString, p_UserString2, p_ErrValStr, p_NonValStr, p_HErrValStr})
        Assert.Equal({True, True, True, True, False, False}, {p_OutAlarm_Checked, p_RecFolde_Checked, p_StartTime_Checked, p_EndTime_Checked, p_No_Checked, p_ProgramChecked})
        Assert.EndsWith("ESM", p_ESMPath)
    End Sub

    ''' <param name="folders">subfolders of the save folder, "|"-separated; Nothing: no save folder</param>
    <Theory>
    <InlineData("20261214.003|20261215.010|notes", "", 11)>
    <InlineData("20261213.999|20261214.998|20261215.005", "", 6)>
    <InlineData(Nothing, "", 1)>
    <InlineData("20261215.010", "7", 7)>
    Public Sub RecordingFolderNumberComesFromTheSaveFolder(ByVal folders As String, ByVal recNo As String, ByVal expected As Integer)
        ' As the data expects: the number is the suffix of the latest-dated folder plus 1, so .010
        ' gives 11 and .005 gives 6 despite .999 and .998. Other folder names are ignored, no save
        ' folder gives 1, and a REC_NO that is set (7) is used as it is.
        Dim save As String = Path.Combine(m_Temp, "save")
        If folders IsNot Nothing Then
            For Each f As String In folders.Split("|"c)
                Directory.CreateDirectory(Path.Combine(save, f))
            Next
        End If
        WriteSettingIni("[SETTING]", "SAVE_FOLDER=" & save, "[REC_FOLDER]", "REC_NO=" & recNo)

        Assert.True(mduCommon.fncAppInit())

        Assert.Equal(expected, p_RecNo)
    End Sub

    ''' <summary>The maker and suite folder names, as mduCommon holds them.</summary>
    Private Shared Function ModuleConst(ByVal name As String) As String
        ' The private constant is read by reflection, so the test builds the same folder path as
        ' mduCommon without repeating the names.
        Return CStr(GetType(mduCommon).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing))
    End Function

    ''' <param name="markers">marker files in the program's folder, "|"-separated</param>
    ''' <param name="selectLang">SelectLang in the suite's Language.ini, or Nothing for no file</param>
    <Theory>
    <InlineData("LANG_EN", Nothing, CInt(mduCommon.EN_LANGUAGE.ENG), "en", "ESLogger - Settings")>
    <InlineData("LANG_ZH-CHS", "1", CInt(mduCommon.EN_LANGUAGE.ZH_CHS), "zh", "ESLogger - 设置")>
    <InlineData("LANG_JA|LANG_EN", "2", CInt(mduCommon.EN_LANGUAGE.JPN), "ja", "ESLogger - 設定")>
    <InlineData("", "2", CInt(mduCommon.EN_LANGUAGE.ZH_CHS), "zh", "ESLogger - 设置")>
    <InlineData("", Nothing, CInt(mduCommon.EN_LANGUAGE.JPN), "ja", "ESLogger - 設定")>
    Public Sub MarkerFilesAndLanguageIniChooseTheCulture(ByVal markers As String, ByVal selectLang As String, ByVal lang As Integer, ByVal culture As String, ByVal title As String)
        ' RemoveEmptyEntries turns "" into no markers. As the data expects, a marker file wins
        ' over Language.ini, and LANG_JA wins over LANG_EN. Without markers SelectLang decides (2
        ' gives ZH_CHS), and with neither the result is JPN.
        For Each m As String In markers.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
            File.WriteAllText(Path.Combine(m_AppDir, m), "")
        Next
        If selectLang IsNot Nothing Then
            ' The Language.ini file goes under XDG_CONFIG_HOME, which the constructor points into
            ' the temporary folder, in the maker and suite subfolders.
            Dim dir As String = Path.Combine(m_Temp, "config", ModuleConst("C_FOLDER_OMRON"), ModuleConst("C_FOLDER_WIPES"))
            Directory.CreateDirectory(dir)
            File.WriteAllText(Path.Combine(dir, "Language.ini"), "[Language]" & vbCrLf & "SelectLang=" & selectLang & vbCrLf)
        End If

        Assert.True(mduCommon.fncAppInit())

        Assert.Equal(lang, Global.ESLogger.My.MySettings.Default.WIP_LANGUAGE)
        Assert.Equal(culture, Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName)
        ' Resources are looked up by the current UI culture, so the title shows which culture was
        ' applied.
        Assert.Equal(title, Global.ESLogger.My.Resources.IDS_FORM_TITLE)
    End Sub

    <Fact>
    Public Sub TextBoxExWrapsItsTextAtItsWidth()
        Const s As String = "The quick brown fox jumps over the lazy dog"
        Using tb As New TextBoxEx()
            ' A width of 80 is narrower than the sentence, so setting Text must wrap it.
            tb.Width = 80
            tb.Text = s

            Dim lines() As String = tb.Text.Split({vbCrLf}, StringSplitOptions.None)
            Assert.True(lines.Length > 1)
            ' Joining the lines gives back the original, so wrapping only adds CRLFs and drops no
            ' character, including the spaces.
            Assert.Equal(s, String.Concat(lines))
            For Each l As String In lines
                ' Each line, measured with the box's own font, must fit within the box width.
                Assert.True(TextRenderer.MeasureText(l, tb.Font).Width <= tb.Width, l)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TextNewLineKeepsDoubleByteCharactersWhole()
        Const s As String = "設定ファイルの読み込みに失敗しましたABC"
        Using tb As New TextBoxEx()
            tb.Width = 60

            ' TextNewLine is called directly. Joining its lines back gives the original string, so
            ' no double-byte character is split or lost at a line break.
            Dim lines() As String = tb.TextNewLine(s, tb).Split({vbCrLf}, StringSplitOptions.None)

            Assert.True(lines.Length > 1)
            Assert.Equal(s, String.Concat(lines))
        End Using
    End Sub
End Class
