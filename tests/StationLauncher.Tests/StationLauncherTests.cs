/*
 * Launcher tests, each run against a throwaway copy of the launcher. LauncherFolder copies the
 * launcher, Util and this test assembly into a fresh temporary folder. Run starts the assembly
 * under mono with MONO_REGISTRY_PATH set to a registry folder inside it and returns the lines it
 * prints. Dispose deletes the folder, registry included. Tests pass a registry key, name and value
 * through Run for the harness to seed, then compare the printed tool path and environment. The
 * button test drops a renamed copy of this assembly where a tool is expected and waits for it to
 * report the folders it was started in.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Xunit;

namespace StationLauncher.Tests
{
    /// <summary>
    /// Each test lays a launcher out in a temporary folder (the launcher, Util and this assembly, whose
    /// Main is Harness) with a registry of its own, and runs the launcher code there in a child process.
    /// </summary>
    public sealed class LauncherFolder : IDisposable
    {
        /// <summary>
        /// A Guid in the name gives each test its own files and registry.
        /// </summary>
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "launcher" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Kept inside Folder so that deleting the folder also removes the registry.
        /// </summary>
        public string Registry { get { return Path.Combine(Folder, "registry"); } }

        public LauncherFolder()
        {
            Directory.CreateDirectory(Folder);
            string here = AppDomain.CurrentDomain.BaseDirectory;
            // The files are taken from this test's output folder; File.Copy throws if one is not
            // there.
            foreach (string file in new[] { "StationLauncher.exe", "Util.dll", "StationLauncher.Tests.exe" })
            {
                File.Copy(Path.Combine(here, file), Path.Combine(Folder, file));
            }
        }

        /// <summary>Runs Harness with these arguments; returns its output lines.</summary>
        public string[] Run(params string[] args)
        {
            // Each argument is wrapped in double quotes so a path with spaces stays one argument.
            var psi = new ProcessStartInfo("mono")
            {
                Arguments = "\"" + Path.Combine(Folder, "StationLauncher.Tests.exe") + "\" " + string.Join(" ", Array.ConvertAll(args, a => "\"" + a + "\"")),
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            // Registry writes by the harness go only to this launcher's folder, not to one shared
            // by other tests.
            psi.EnvironmentVariables["MONO_REGISTRY_PATH"] = Registry;
            using (Process p = Process.Start(psi))
            {
                string output = p.StandardOutput.ReadToEnd();
                string error = p.StandardError.ReadToEnd();
                Assert.True(p.WaitForExit(60000), "the harness did not end");
                // The child's error output becomes the failure message when it exits with a
                // non-zero code.
                Assert.True(p.ExitCode == 0, error);
                // Empty entries are dropped, so index 0 is the tool path and index 1 the
                // WipVersion in path mode.
                return output.Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);
            }
        }

        public void Dispose()
        {
            // Recursive, so the copied files, tool folders and registry go with it.
            Directory.Delete(Folder, true);
        }
    }

    public class StationLauncherTests
    {
        // Installer key and value of the last tool (Const.cs:54-55).
        private const string InstalledViewerKey = @"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components\7A5ADFDF45887EF7B298619E7E450A75";
        private const string InstalledViewerValue = "F5B35E254269D144A8F7968B258B9887";

        [Theory]
        [InlineData("RemoteSettingTool", @"ESStationTool\ESStationTool.exe")]
        [InlineData("ESLoggerLight", @"ESLogger\ESLogger.exe")]
        [InlineData("SDViewerES", @"SDViewerES\WipES.exe")]
        [InlineData("EnervyViewer", @"EnergyViewer\EnergyViewer.exe")]
        public void ToolsAreFoundInTheirSubfolderOfTheLauncher(string tool, string relative)
        {
            using (var launcher = new LauncherFolder())
            {
                // The first printed line is what GetExeFilePath returned for the tool.
                Assert.Equal(Path.Combine(launcher.Folder, relative), launcher.Run("path", tool)[0]);
            }
        }

        [Fact]
        public void TheInstalledViewerIsStartedFromTheFolderItsInstallerNamesWhenItsExeIsThere()
        {
            using (var launcher = new LauncherFolder())
            {
                string install = Path.Combine(launcher.Folder, "installed");
                Directory.CreateDirectory(install);
                // The value names a file in the install folder; the launcher is expected to look
                // for WipES.exe beside it.
                string value = Path.Combine(install, "WipES.dll");

                // The installer names the folder, but WipES.exe is not in it: the help page is given.
                Assert.Equal(Path.Combine(launcher.Folder, "wipes_cm_en.html"), launcher.Run("path", "WaveInspireES", InstalledViewerKey, InstalledViewerValue, value)[0]);

                // An empty file is enough, since the test expects only its presence to matter.
                File.WriteAllText(Path.Combine(install, "WipES.exe"), "");
                // Each Run is a new process, so the same key is seeded again here.
                string[] lines = launcher.Run("path", "WaveInspireES", InstalledViewerKey, InstalledViewerValue, value);
                Assert.Equal(Path.Combine(install, "WipES.exe"), lines[0]);
                // Its value is named by the WIP201 product code, so the environment stays WIP201.
                Assert.Equal("wip201Older", lines[1]);
            }
        }

        [Fact]
        public void AnInstalledWip250ToolSwitchesTheEnvironmentButIsStillStartedBesideTheLauncher()
        {
            using (var launcher = new LauncherFolder())
            {
                // This seeds an uninstall entry for the tool, yet the expected path is still in
                // the launcher's own subfolder.
                string[] lines = launcher.Run("path", "EnervyViewer", @"Software\Microsoft\Windows\CurrentVersion\Uninstall\EnergyViewer", "InstallLocation", "/opt/EnergyViewer/");
                Assert.Equal(Path.Combine(launcher.Folder, @"EnergyViewer\EnergyViewer.exe"), lines[0]);
                Assert.Equal("wip250", lines[1]);
            }
        }

        [Theory]
        [InlineData(new string[0], "wipes_cm_en.html")]
        [InlineData(new[] { "LANG_JA" }, "wipes_cm_jp.html")]
        [InlineData(new[] { "LANG_ZH-CHS" }, "wipes_cm_zh-chs.html")]
        [InlineData(new[] { "LANG_JA", "LANG_ZH-CHS" }, "wipes_cm_jp.html")]
        public void WithoutTheInstalledViewerTheHelpPageOfTheMarkerLanguageIsGiven(string[] markers, string page)
        {
            using (var launcher = new LauncherFolder())
            {
                // Empty marker files named after a language; with both present the Japanese page
                // is expected.
                foreach (string m in markers)
                {
                    File.WriteAllText(Path.Combine(launcher.Folder, m), "");
                }
                Assert.Equal(Path.Combine(launcher.Folder, page), launcher.Run("path", "WaveInspireES")[0]);
                // The page is shipped beside the launcher.
                Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, page)), page);
            }
        }

        [Fact]
        public void AButtonStartsItsProgramFromTheProgramsFolder()
        {
            using (var launcher = new LauncherFolder())
            {
                // A managed program where the launcher looks for the SD data viewer (this assembly, whose
                // Main without arguments notes the folders it runs in).
                string folder = Path.Combine(launcher.Folder, "SDViewerES");
                Directory.CreateDirectory(folder);
                // Started without arguments, this copy writes started.txt in its own folder.
                File.Copy(Path.Combine(launcher.Folder, "StationLauncher.Tests.exe"), Path.Combine(folder, "WipES.exe"));

                // The argument is the control name Controls.Find looks up on MainForm.
                launcher.Run("click", "btnSDViewerES");
                string started = Path.Combine(folder, "started.txt");
                // Polling up to 150 times at 100 ms (15 s), since the tool is its own process and
                // may still be running after the harness ends.
                for (int i = 0; i < 150 && !File.Exists(started); i++)
                {
                    Thread.Sleep(100);
                }
                Assert.True(File.Exists(started), "the program was not started from its folder");
                string[] lines = File.ReadAllLines(started);
                // BaseDirectory ends with a separator while the working directory does not, hence
                // the trim on the first line only.
                Assert.Equal(folder, lines[0].TrimEnd('/'));
                Assert.Equal(folder, lines[1]);
            }
        }
    }
}
