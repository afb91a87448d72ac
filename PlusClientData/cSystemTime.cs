/*
 * Sets the PC's local clock through Windows' SetLocalTime, copying a DateTime's parts into the
 * SYSTEMTIME struct that call takes.
 */
using System;
using System.Runtime.InteropServices;

namespace PlusClientData {
    /// <summary>The PC's clock.</summary>
    public static class cSystemTime {
        /// <summary>
        /// Sequential layout keeps the eight 16-bit fields in the order Windows reads them.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct SYSTEMTIME {
            public short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds;
        }

        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool SetLocalTime(ref SYSTEMTIME st);

        /// <summary>Sets the PC's local time (Windows' SetLocalTime); false where it is not set (not Windows, or refused).</summary>
        public static bool SetLocalTimeX(DateTime dtLocal) {
            // Other platforms get false before the kernel32 call is made.
            if (Environment.OSVersion.Platform != PlatformID.Win32NT) return false;
            var st = new SYSTEMTIME { wYear = (short)dtLocal.Year, wMonth = (short)dtLocal.Month, wDayOfWeek = (short)dtLocal.DayOfWeek, wDay = (short)dtLocal.Day,
                wHour = (short)dtLocal.Hour, wMinute = (short)dtLocal.Minute, wSecond = (short)dtLocal.Second, wMilliseconds = (short)dtLocal.Millisecond };
            // SetLocalTime's own result: false when Windows refuses the change.
            return SetLocalTime(ref st);
        }
    }
}
