/*
 * Wraps the Windows PlaySound function from winmm.dll in static Play and Stop methods, each of
 * which writes any exception from the call to Trace and rethrows it.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace TelmeVan.Media
{
    public class IDMultiMedia
    {
        [DllImport("winmm.dll", SetLastError = true)]
        [Localizable(false)]
        private static extern bool PlaySound(string pszSound, UIntPtr hmod, uint fdwSound);

        public static bool Play(string strFileName)
        {
            bool res = false;
            try
            {
                // PlaySound reports failure by returning false rather than throwing, so res is the
                // normal failure signal. The exception path covers failures of the native call
                // itself.
                res= PlaySound(strFileName, UIntPtr.Zero, 139329);
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message);
                // A bare throw rethrows the exception with its original stack trace.
                throw;
            }

            return res;
        }
        
        public static void Stop()
        {
            try
            {
                // The return value is ignored, so Stop gives no sign of whether anything was
                // stopped.
                PlaySound(string.Empty, UIntPtr.Zero, (1 << 6)); 
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message);
                throw;
            }
        }
    }
}
