/*
 * Records a lock held on a function group: the group's ID plus the lock's name and workstation,
 * with the same shape as the credential lock but keyed by group.
 */
namespace VelocityDoorGroups.Locks
{


    class FunctionGroupLock
    {
        private int _FunctionGroupID;
        private string _LockName;
        private string _LockWorkstation;
        /// <summary>
        /// The ID starts at zero and both strings stay null until assigned.
        /// </summary>
        public FunctionGroupLock()
        {

        }

        public int FunctionGroupID
        {
            get
            {
                return _FunctionGroupID;
            }
            set
            {
                _FunctionGroupID = value;
            }
        }

        public string LockName
        {
            get
            {
                return _LockName;
            }
            set
            {
                _LockName = value;
            }
        }

        /// <summary>
        /// Taken as given, with no check for null or an empty value.
        /// </summary>
        public string LockWorkstation
        {
            get
            {
                return _LockWorkstation;
            }
            set
            {
                _LockWorkstation = value;
            }
        }
    }

}
