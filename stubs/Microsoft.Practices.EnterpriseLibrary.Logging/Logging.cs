// Stand-in for Microsoft Enterprise Library Logging (LogEntry, Logger.Write), used by TelmeVan's
// IDLogger. Entries are written to System.Diagnostics.Trace, one line each: title, categories,
// priority, message and extended properties. Only the members TelmeVan calls.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

namespace Microsoft.Practices.EnterpriseLibrary.Logging
{
    public class LogEntry
    {
        public LogEntry()
        {
            Categories = new List<string>();
            ExtendedProperties = new Dictionary<string, object>();
            Priority = -1;
        }

        public string Message { get; set; }
        public int Priority { get; set; }
        public string Title { get; set; }
        public ICollection<string> Categories { get; set; }
        public IDictionary<string, object> ExtendedProperties { get; set; }

        public override string ToString()
        {
            return string.Format("{0} [{1}] ({2}) {3}{4}", Title, string.Join(",", Categories), Priority, Message,
                string.Concat(ExtendedProperties.Select(p => "; " + p.Key + "=" + p.Value)));
        }
    }

    public static class Logger
    {
        public static void Write(LogEntry log)
        {
            Trace.WriteLine(log.ToString());
        }
    }

    [Serializable]
    public class LoggingException : Exception
    {
        public LoggingException(string message) : base(message) { }
    }
}

namespace Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
{
    /// <summary>Named only in using lines of TelmeVan.</summary>
    internal static class NamespaceMarker { }
}
