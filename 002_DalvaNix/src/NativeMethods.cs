using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace DalvaNix
{
    /// <summary>
    /// The avicap32/user32 calls of the photo capture. Where these libraries are not present, each
    /// call answers as a machine without a capture driver does: no driver, no window, no result.
    /// </summary>
    internal static class NativeMethods
    {
        [DllImport("avicap32.dll", EntryPoint = "capCreateCaptureWindowA")]
        private static extern int CapCreateCaptureWindowA(string lpszWindowName, int dwStyle, int x, int y, int nWidth, int nHeight, int hWndParent, int nID);

        [DllImport("avicap32.dll", EntryPoint = "capGetDriverDescriptionA")]
        private static extern bool CapGetDriverDescriptionA(short wDriver, string lpszName, int cbName, string lpszVer, int cbVer);

        [DllImport("user32.dll", EntryPoint = "SendMessageA")]
        private static extern int SendMessageA(int hWnd, int wMsg, int wParam, int lParam);

        [DllImport("user32.dll", EntryPoint = "SetWindowPos")]
        private static extern int SetWindowPosNative(int hWnd, int hWndInsertAfter, int x, int y, int cx, int cy, int wFlags);

        [DllImport("user32.dll", EntryPoint = "DestroyWindow")]
        private static extern bool DestroyWindowNative(int hWnd);

        internal static int capCreateCaptureWindowA(string lpszWindowName, int dwStyle, int x, int y, int nWidth, int nHeight, int hWndParent, int nID)
        {
            try { return CapCreateCaptureWindowA(lpszWindowName, dwStyle, x, y, nWidth, nHeight, hWndParent, nID); }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException) { return 0; }
        }

        internal static bool capGetDriverDescriptionA(short wDriver, string lpszName, int cbName, string lpszVer, int cbVer)
        {
            try { return CapGetDriverDescriptionA(wDriver, lpszName, cbName, lpszVer, cbVer); }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException) { return false; }
        }

        internal static int SendMessage(int hWnd, int wMsg, int wParam, int lParam)
        {
            try { return SendMessageA(hWnd, wMsg, wParam, lParam); }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException) { return 0; }
        }

        internal static int SetWindowPos(int hWnd, int hWndInsertAfter, int x, int y, int cx, int cy, int wFlags)
        {
            try { return SetWindowPosNative(hWnd, hWndInsertAfter, x, y, cx, cy, wFlags); }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException) { return 0; }
        }

        internal static bool DestroyWindow(int hWnd)
        {
            try { return DestroyWindowNative(hWnd); }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException) { return false; }
        }

        /// <summary>
        /// Opens a document or link with the desktop's program (Process.Start). Where the shell can't hand it
        /// on (Mono on Unix throws Win32Exception), xdg-open opens it; if that can't start, its exception is thrown.
        /// </summary>
        internal static void OpenDocument(string target)
        {
            try { Process.Start(target); }
            catch (Win32Exception) when (Environment.OSVersion.Platform == PlatformID.Unix)
            {
                Process.Start(new ProcessStartInfo("xdg-open", "\"" + target + "\"") { UseShellExecute = false });
            }
        }
    }
}
