// Stand-in for the exceptions of the outside Velocity client SDK (VelocityAdapter.Exceptions).
using System;

namespace VelocityAdapter.Exceptions
{
    /// <summary>
    /// Exceptions with a message and an error code that is 0 when not given.
    /// </summary>
    public class VelocityException : Exception
    {
        public enum ErrorCodes { VelocityServerNotConnected = 10001 }

        public VelocityException(string sMessage) : base(sMessage) { }

        public VelocityException(string sMessage, int iErrorCode) : base(sMessage)
        {
            ErrorCode = iErrorCode;
        }

        public int ErrorCode { get; private set; }
    }

    public class VelocityPermissionDeniedException : VelocityException
    {
        public VelocityPermissionDeniedException(string sMessage, int iErrorCode) : base(sMessage, iErrorCode) { }
    }

    public class VelocityAccessDeniedException : VelocityException
    {
        public VelocityAccessDeniedException(string sMessage, int iErrorCode) : base(sMessage, iErrorCode) { }
    }
}
