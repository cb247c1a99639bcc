using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.Remoting.Messaging;

namespace TelmeVan.Threading
{
    internal static class BeginInvokeWithTimeout
    {
        // Delegate has to be self contained, it has no UI context info with it when it gets called so can
        // not touch DLL's GUI etc.
        // Add the logic to run any 3rd party code under a timeout.
        [Localizable(false)]
        internal static void CallBeginInvokeWithTimeout(Action method, int milliseconds)
        {
            var ar = method.BeginInvoke(EndInvokeCallback, null);

            // Wait...
            // If method returns then it continues, otherwise we wait...
            var completed = ar.AsyncWaitHandle.WaitOne(milliseconds); // <- otherwise, this set amount of ms.

            // Check for time out
            if (completed == false) {
                // Ouch - Time out!  The method never called EndInvoke!
                // Throw time out exception
                throw new TimeoutException("Async method did not complete in specified timeout");
            }
        }
        // Prevents unhandled exceptions on background threads.
        [Localizable(false)]
        private static void EndInvokeCallback(IAsyncResult ar)
        {
            try
            {
                var result = (AsyncResult)ar;
                var d = (Action)result.AsyncDelegate;
                d.EndInvoke(ar);
            }
            catch (Exception ex)
            {
                Trace.WriteLine("BeginInvokeWithTimeout.EndInvokeCallback Error: caught: " + ex.Message);
            }
        }

    }
}
