using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Security;

namespace TelmeVan.Extensions
{
    public static class ExceptionExtensions
    {
        /// <summary>
        /// In many cases exceptions can occur on background threads and if not captured will not be
        /// displayed to the user.  This method is a centeralized function to write the exception to the 
        /// trace object so that it shows up in both the ide and using tools such as DebugView.
        /// </summary>
        /// <param name="ex">The ex.</param>
        [Localizable(false)]
        public static void WriteToTrace(this Exception ex)
        {
            // Only Source and Message are written. The stack trace and inner exceptions are not
            // included.
            string message = String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message);

            Trace.WriteLine(message);
        }
    }
}
