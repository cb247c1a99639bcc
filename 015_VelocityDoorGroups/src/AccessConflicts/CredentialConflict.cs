/*
 * Holds one credential conflict record: a credential ID, a controller ID, a function index and a
 * door group name. Each is a plain get/set property over its own field, with no checks.
 */
namespace VelocityDoorGroups.AccessConflicts
{
    internal class CredentialConflict
    {
        public CredentialConflict()
        {
        }

        /// <summary>
        /// The integer fields start at -1 and the name at an empty string, so an unset value can be
        /// told apart from ID 0.
        /// </summary>
        private int _CredentialID = -1;
        public int CredentialID
        {
            get { return this._CredentialID; }
            set { this._CredentialID = value; }
        }

        private int _ControllerID = -1;
        public int ControllerID
        {
            get { return this._ControllerID; }
            set { this._ControllerID = value; }
        }

        private int _FunctionIndex = -1;
        public int FunctionIndex
        {
            get { return this._FunctionIndex; }
            set { this._FunctionIndex = value; }
        }

        private string _DoorGroupName = "";
        public string DoorGroupName
        {
            get { return this._DoorGroupName; }
            set { this._DoorGroupName = value; }
        }

    }
}
