/*
 * Holds the outcome of a door group operation: a success flag plus one message for success and one
 * for failure. Each is a plain settable property with no checks, so callers decide which message
 * applies.
 */
using System.Collections;

namespace VelocityDoorGroups.Doors
{
    internal class DoorGroupResult : IDoorGroupResult
    {

        private bool _Success;
        private string _SuccessMessage;
        private string _FailMessage;
        private ArrayList _ConflictControllers = new ArrayList();
        /// <summary>
        /// Leaves every field at its default, so a new result reports Success as false and both
        /// messages as null until set.
        /// </summary>
        public DoorGroupResult()
        {

        }

        /// <summary>
        /// Setting this flag does not clear or change either message.
        /// </summary>
        public bool Success
        {
            get
            {
                return _Success;
            }
            set
            {
                _Success = value;
            }
        }

        public string SuccessMessage
        {
            get
            {
                return _SuccessMessage;
            }
            set
            {
                _SuccessMessage = value;
            }
        }

        public string FailMessage
        {
            get
            {
                return _FailMessage;
            }
            set
            {
                _FailMessage = value;
            }
        }

    }
}
