/*
 * Finds where each of five station tools lives. Four tools get a fixed path under the launcher's
 * own folder. WaveInspireES gets its path from an installer record in the local machine registry,
 * with a language-specific readme page as fallback. GetExeFilePath calls GetExecutablePath, which
 * uses getPathKey to pick an HKLM key and reads that key's first value; as a side effect this can
 * switch the shared WipInfo.WipVersion to wip250. OpenRegistry separately opens HKEY_CLASSES_ROOT
 * keys for the older environment and hands the open key to the caller. Each lookup is a switch
 * over ToolName, so a new tool must be added to every switch.
 */
using System;
using Microsoft.Win32;
using System.Windows.Forms;
using System.IO;
using Util;

namespace StationLauncher
{
    /// <summary>
    /// Holds only private constants and static helpers, with nothing cached, so every call rereads
    /// the registry and the file system.
    /// </summary>
    class Const
    {
        // ESStationTool
        private const string settingToolPath  = @"ESStationTool\ESStationTool.exe";
        // ESLoggerLight
        private const string loggerPath       = @"ESLogger\ESLogger.exe";
        // WipES（SDViewerES）
        private const string viewerPath       = @"SDViewerES\WipES.exe";
        // EnergyViewer
        private const string energyViewerPath = @"EnergyViewer\EnergyViewer.exe";

        /// <summary>
        /// WIP201環境 （旧）
        /// </summary>
        // ESStationTool
        private const string SettingToolKey             = @"CLSID\{8D879AD1-43D6-4B43-95C7-FE98757F513D}\InprocServer32";
        // ESLoggerLight
        private const string ESLoggerLightKey = @"Installer\Products\8238499B0FAE6CB42A59CDCA4FA96F02";
        // WipES（SDViewerES）
        private const string SDViewerESKey             = @"Installer\Products\0A5577DCAE357824396563F46F700BC1";
        // EnergyViewer
        private const string EnergyViewerKey          = @"CLSID\{4DAC92E9-7A85-4127-A44A-CD72AEE35CF6}\InprocServer32";
        // WaveInspireES
        private const string WaveInspireESKey  = @"Installer\Products\F5B35E254269D144A8F7968B258B9887";

        /// <summary>
        /// WIP250環境
        /// </summary>
        // RemoteSettingTool
        private const string SettingToolPathKey = @"Software\Microsoft\Windows\CurrentVersion\Uninstall\Wip Station settings";
        /// <summary>
        /// GetExecutablePath reads the first value name of this uninstall key, not this name.
        /// </summary>
        private const string SettingToolPathValue = @"InstallLocation";
        // ESLoggerLight
        private const string ESLoggerLightPathKey = @"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components\6EC9257577FD9A0E47B9548761633D08";
        /// <summary>
        /// For the installer component keys, the value name is the product code string, the same
        /// text that ends the matching HKCR Installer\Products key above.
        /// </summary>
        private const string ESLoggerLightPathValue = @"8238499B0FAE6CB42A59CDCA4FA96F02";
        // WipES（SDViewerES）
        private const string SDViewerESPathKey = @"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components\1D179B959A409FB01B54D3062EC392F9";
        private const string SDViewerESPathValue = @"0A5577DCAE357824396563F46F700BC1";
        // EnergyViewer
        private const string EnergyViewerPathKey = @"Software\Microsoft\Windows\CurrentVersion\Uninstall\EnergyViewer";
        private const string EnergyViewerPathValue = @"InstallLocation";
        // WaveInspireES
        private const string WaveInspireES201PathKey = @"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components\7A5ADFDF45887EF7B298619E7E450A75";
        /// <summary>
        /// GetExecutablePath compares each first value name against this constant to decide whether
        /// the machine counts as WIP250.
        /// </summary>
        private const string WaveInspireES201PathValue = @"F5B35E254269D144A8F7968B258B9887";

        // WaveInspireES Readme.html path
        private static string wipPctPathJA = @"wipes_cm_jp.html";
        private static string wipPctPathEN = @"wipes_cm_en.html";
        private static string wipPctPathZHCHS = @"wipes_cm_zh-chs.html";

        /// <summary>
        /// ツール名
        /// </summary>
        internal enum ToolName
        {
            /// <summary>
            /// Every switch below handles all five members; a member left out of a switch yields
            /// null or an empty string there.
            /// </summary>
            RemoteSettingTool = 0,
            ESLoggerLight,
            SDViewerES,
            EnervyViewer,
            WaveInspireES
        }

        /// <summary>
        /// 該当するレジストリキーを返す
        /// </summary>
        /// <param name="tn">ツール名</param>
        /// <returns>オープンされたRegistryKey、キーが開けない場合はnullを返す</returns>
        internal static RegistryKey OpenRegistry(ToolName tn)
        {
            // Stays null when tn matches no case, and OpenSubKey also returns null for a missing
            // key, so callers must null-check; a non-null key is open and the caller has to close
            // it.
            RegistryKey rk = null;

            switch (tn)
            {
                case ToolName.RemoteSettingTool :
                    // Read-only opens under HKEY_CLASSES_ROOT: two COM class registrations and
                    // three installer product entries.
                    rk = Registry.ClassesRoot.OpenSubKey(SettingToolKey);
                    break;

                case ToolName.ESLoggerLight:
                    rk = Registry.ClassesRoot.OpenSubKey(ESLoggerLightKey);
                    break;

                case ToolName.SDViewerES:
                    rk = Registry.ClassesRoot.OpenSubKey(SDViewerESKey);
                    break;

                case ToolName.EnervyViewer:
                    rk = Registry.ClassesRoot.OpenSubKey(EnergyViewerKey);
                    break;

                case ToolName.WaveInspireES:
                    rk = Registry.ClassesRoot.OpenSubKey(WaveInspireESKey);
                    break;
            }
            return rk;
        }

        /// <summary>
        /// rootキー名称を返す
        /// </summary>
        private static string getPathKey(ToolName toolName)
        {
            // An unknown tool name returns the empty string.
            string r = "";

            switch (toolName)
            {
                case ToolName.RemoteSettingTool:
                    r = SettingToolPathKey;
                    break;

                case ToolName.ESLoggerLight:
                    r = ESLoggerLightPathKey;
                    break;

                case ToolName.SDViewerES:
                    r = SDViewerESPathKey;
                    break;

                case ToolName.EnervyViewer:
                    r = EnergyViewerPathKey;
                    break;

                case ToolName.WaveInspireES:
                    r = WaveInspireES201PathKey;
                    break;
            }

            return r;
        }

        /// <summary>
        /// インストールパスを含むValueの名称を返す
        /// </summary>
        private static string getValueKey(ToolName toolName)
        {
            // Pairs each tool with the value name that belongs to getPathKey's key; an unknown
            // tool gets an empty string.
            string r = "";

            switch (toolName)
            {
                case ToolName.RemoteSettingTool:
                    r = SettingToolPathValue;
                    break;

                case ToolName.ESLoggerLight:
                    r = ESLoggerLightPathValue;
                    break;

                case ToolName.SDViewerES:
                    r = SDViewerESPathValue;
                    break;

                case ToolName.EnervyViewer:
                    r = EnergyViewerPathValue;
                    break;

                case ToolName.WaveInspireES:
                    r = WaveInspireES201PathValue;
                    break;
            }

            return r;
        }

        /// <summary>
        /// ツールのインストールパスを返す
        /// </summary>
        internal static string GetExecutablePath(ToolName toolName)
        {
            string r = "";

            // Opened read-only from HKEY_LOCAL_MACHINE; when the key is absent OpenSubKey returns
            // null, and the method returns the empty string.
            RegistryKey rk = Registry.LocalMachine.OpenSubKey(getPathKey(toolName));
            if (rk != null)
            {
                string[] Keys = rk.GetValueNames();
                if (Keys != null && Keys.Length > 0)
                {
                    // Only the first value name is used, whatever else the key holds. Any first
                    // name other than the WaveInspireES product code sets the shared WipVersion to
                    // wip250, for example InstallLocation from the RemoteSettingTool key. Nothing
                    // here sets it back to wip201Older, so once any tool reports WIP250 it stays
                    // that way for the process.
                    if (Keys[0] != WaveInspireES201PathValue)
                    {
                        // WIP250
                        WipInfo.WipVersion = WipInfo.wipVer.wip250;
                    }

                    r = (string)rk.GetValue(Keys[0]);
                }
            }

            return r;
        }

        /// <summary>
        /// ツールの実行ファイルのパスを返す
        /// </summary>
        internal static string GetExeFilePath(ToolName toolName)
        {
            string executablePath = "";

            // Runs for every tool, so the WipVersion side effect happens even though the first
            // four cases then replace the result with a fixed path under Application.StartupPath.
            executablePath = GetExecutablePath(toolName);

            switch (toolName)
            {
                case ToolName.RemoteSettingTool:
                    // ESStationTool
                    executablePath = System.IO.Path.Combine(Application.StartupPath, settingToolPath);
                    break;

                case ToolName.ESLoggerLight:
                    // ESLoggerLight
                    executablePath = System.IO.Path.Combine(Application.StartupPath, loggerPath);
                    break;

                case ToolName.SDViewerES:
                    // WipES
                    executablePath = System.IO.Path.Combine(Application.StartupPath, viewerPath);
                    break;

                case ToolName.EnervyViewer:
                    // EnergyViewer
                    executablePath = System.IO.Path.Combine(Application.StartupPath, energyViewerPath);
                    break;

                case ToolName.WaveInspireES:
                    // インストールパスが取得できていたら、
                    if (executablePath != null && executablePath.Trim() != "")
                    {
                        // WipES.exe のパスを取得する。
                        string installDir = System.IO.Path.GetDirectoryName(executablePath);
                        // GetDirectoryName drops the last segment, so a stored C:\A\B\x.dll
                        // becomes C:\A\B\WipES.exe, while a stored folder C:\A\B without a
                        // trailing backslash gives C:\A\WipES.exe.
                        executablePath = System.IO.Path.Combine(installDir, "WipES.exe");
                    }

                    // Falls back when no install path was found or WipES.exe is not there; the
                    // resulting readme path is not itself checked for existence.
                    if (executablePath == null || executablePath == "" || !System.IO.File.Exists(executablePath))
                    {
                        // ReadMe.html のパスを取得する。
                        string wipPath = StationLauncher.Properties.Settings.Default.WIP_CM;

                        // Marker files beside the launcher pick the page: LANG_JA first, then
                        // LANG_ZH-CHS, otherwise English. Unlike Program.Main, LANG_EN is never
                        // tested, and the WIP_CM setting read above is always replaced by one of
                        // the three names.
                        if (System.IO.File.Exists(System.IO.Path.Combine(Application.StartupPath, "LANG_JA")))
                        {
                            wipPath = wipPctPathJA;
                        }
                        else if (System.IO.File.Exists(System.IO.Path.Combine(Application.StartupPath, "LANG_ZH-CHS")))
                        {
                            wipPath = wipPctPathZHCHS;
                        }
                        else
                        {
                            wipPath = wipPctPathEN;
                        }

                        executablePath = System.IO.Path.Combine(Application.StartupPath, wipPath);
                    }

                    break;
            }

            // For the first four tools this is a full path that has not been checked for
            // existence.
            return executablePath;
        }
    }
}
