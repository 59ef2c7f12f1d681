/*
 * Brings an already running copy of this program to the front. It lists processes with the current
 * name, skips the current id, restores the first other one's main window, activates it and returns
 * true; with no other copy it returns false.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace Util
{
	public class MyProcess 
	{
		[DllImport("USER32.DLL", CharSet = CharSet.Auto)]
		private static extern int ShowWindow(IntPtr hWnd, int nCmdShow);

		[DllImport("USER32.DLL", CharSet = CharSet.Auto)]
		private static extern bool SetForegroundWindow(IntPtr hWnd);

		private const int SW_NORMAL = 1;

		public static bool ShowPrevProcess()
		{
			Process curProc = Process.GetCurrentProcess();
			return ShowPrevProcess(curProc.Id, curProc.ProcessName);
		}

		public static bool ShowPrevProcess(int iThisProcessId, string processName)
		{
			Process[] proc = Process.GetProcessesByName(processName);
			foreach (Process p in proc)
			{
				if (p.Id != iThisProcessId)
				{
					ShowWindow(p.MainWindowHandle, SW_NORMAL);
					SetForegroundWindow(p.MainWindowHandle);
					return true;
				}
			}
			return false;
		}
	}
}
