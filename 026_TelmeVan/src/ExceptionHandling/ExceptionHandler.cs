using System;
using System.Diagnostics;

namespace TelmeVan.ExceptionHandling
{
    /// <summary>
    /// The process's exception policy: every exception handed in is traced with its inner
    /// exceptions, and the caller is told to rethrow it.
    /// </summary>
    public class ExceptionHandler : IExceptionHandler
    {
        public bool Handle(Exception ex)
        {
            Trace.WriteLine("ExceptionHandler: " + ex);
            return true;
        }
    }
}
