/*
 * Records a lock held on a credential: the credential ID plus the lock's name and the workstation
 * that holds it, as plain settable values.
 */
namespace VelocityDoorGroups.Locks
{


    class CredentialLock
    {

        private int _CredentialID;
        private string _LockName;
        private string _LockWorkstation;

        /// <summary>
        /// Name and workstation stay null and the ID zero until set, so callers must fill all
        /// three.
        /// </summary>
        public CredentialLock()
        {

        }

        public int CredentialID
        {
            get
            {
                return _CredentialID;
            }
            set
            {
                _CredentialID = value;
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
        /// Stored as given, with no format or empty check.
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
