/*
 * Flashes a Windows Forms window through the user32 FlashWindowEx call. StartFlashing and
 * StopFlashing both go through FlashWindow. It fills a FLASHWINFO structure with the form's
 * handle, the chosen FlashWindowFlags value, a count of 20 and a 150 ms interval, and reports the
 * result as a boolean instead of throwing.
 */
using System;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Windows.Forms;

namespace TelmeVan.AccessUI
{
    public static class WindowFlasher
    {
        [DllImport("user32.dll")]
        private static extern int FlashWindowEx(ref FLASHWINFO pwfi);
        public static bool StartFlashing(Form formToFlash)
        {
            return FlashWindow(formToFlash, FlashWindowFlags.FLASHW_TRAY);
        }
        public static bool StopFlashing(Form formToStopFlashing)
        {
            return FlashWindow(formToStopFlashing, FlashWindowFlags.FLASHW_STOP);
        }
        private static bool FlashWindow(Form formToFlash, uint fwFlags)
        {
            var flashWindowStatus = false;
            try
            {
                var flashStatus = new FLASHWINFO();
                var flashWindowResult = 0;

                // cbSize must hold the structure's own marshaled size for FlashWindowEx to read
                // it.
                flashStatus.cbSize = Convert.ToUInt32(Marshal.SizeOf(flashStatus));
                // Reading Handle creates the form's window handle if it does not exist yet.
                flashStatus.hwnd = formToFlash.Handle;
                flashStatus.dwFlags = fwFlags;
                // uCount limits flashing to twenty cycles and dwTimeout sets the flash interval in
                // milliseconds, where zero would mean the cursor blink rate.
                flashStatus.uCount = 20;
                flashStatus.dwTimeout = 150;
                flashWindowResult = FlashWindowEx(ref flashStatus);
                if (flashWindowResult > 0) flashWindowStatus = true;
            }
            catch (Exception e)
            {
                Trace.WriteLine("Source:" + e.Source + ", Description:" + e.Message);
            }
            return flashWindowStatus;
        }
    }

    public class FlashWindowFlags
    {
        /// <summary>
        /// STOP ends flashing and restores the window to its normal state.
        /// </summary>
        public const UInt32 FLASHW_STOP = 0;
        public const UInt32 FLASHW_CAPTION = 1;
        public const UInt32 FLASHW_TRAY = 2;
        public const UInt32 FLASHW_ALL = 3;
        public const UInt32 FLASHW_TIMER = 4;
        /// <summary>
        /// TIMERNOFG is 12, the value 8 combined with TIMER (4), and keeps flashing until the
        /// window comes to the foreground.
        /// </summary>
        public const UInt32 FLASHW_TIMERNOFG = 12;
    }

    /// <summary>The FLASHWINFO structure that FlashWindowEx takes.</summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct FLASHWINFO
    {
        /// <summary>
        /// Field order and sequential layout must match the native structure.
        /// </summary>
        public UInt32 cbSize;
        public IntPtr hwnd;
        public UInt32 dwFlags;
        public UInt32 uCount;
        public UInt32 dwTimeout;
    }
}
