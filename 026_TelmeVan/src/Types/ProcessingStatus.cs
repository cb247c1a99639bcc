/*
 * Holds an operation's outcome: a Success, Failed or Cancelled value with an optional message,
 * error code and source, its constructors chaining so each adds one field.
 */
using System.ComponentModel;

namespace TelmeVan.Types
{
    public class ProcessingStatus
    {
        public enum Status
        {
            Success,
            Failed,
            Cancelled
        }

        /// <summary>
        /// Left at defaults, Value is Success, the enum's zero member, and ErrorCode is 0.
        /// </summary>
        public ProcessingStatus() { }

        public ProcessingStatus(Status statusVal)
        {
            Value = statusVal;
        }

        public ProcessingStatus(Status statusVal, string msg)
            : this(statusVal)
        {
            ProcessingMessage = msg;
        }

        public ProcessingStatus(Status statusVal, string msg, int errCode)
            : this(statusVal, msg)
        {
            ErrorCode = errCode;
        }

        public int ErrorCode { get; set; }

        public string ProcessingMessage { get; set; }

        public Status Value { get; set; }

        [Localizable(false)]
        public string Source { get; set; }
    }
}
