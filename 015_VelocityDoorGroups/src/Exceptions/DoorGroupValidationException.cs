/*
 * Signals a failed door group validation, carrying a message and optionally an integer error code.
 */
using System;

namespace VelocityDoorGroups.Exceptions
{
    public class DoorGroupValidationException : Exception
    {
        private int _ErrorCode;

        public DoorGroupValidationException() : base() { }
        public DoorGroupValidationException(string sMessage): base(sMessage) { }
        public DoorGroupValidationException(string sMessage, int iErrorCode) : base(sMessage) 
        {
            _ErrorCode = iErrorCode;
        }

        /// <summary>
        /// Read-only and zero unless the two-argument constructor supplied a code.
        /// </summary>
        public int ErrorCode
        {
            get { return _ErrorCode; }
        }
    }
}
