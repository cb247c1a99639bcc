/*
 * Holds one master access zone row as plain data: controller ID, its own ID and index, Tag and
 * Alert flags, and eight short values SAZ1 to SAZ8. Each property is a direct get/set over a
 * field, with no checks and no database access, so a caller fills the object after the empty
 * constructor.
 */
namespace VelocityDoorGroups.AccessZones
{
    internal class MasterAccessZone
    {
        /// <summary>
        /// No field is initialized, so the IDs and index read 0 and the flags read false until they
        /// are assigned.
        /// </summary>
        private int _ControllerID;
        private int _MasterAccessZoneID;
        private int _MasterAccessZoneIndex;
        private bool _Tag;
        private bool _Alert;
        /// <summary>
        /// SAZ1 through SAZ8 are eight separate fields rather than an array. Code that handles them
        /// by position must pick each property by name, and all of them start at 0.
        /// </summary>
        private short _SAZ1;
        private short _SAZ2;
        private short _SAZ3;
        private short _SAZ4;
        private short _SAZ5;
        private short _SAZ6;
        private short _SAZ7;
        private short _SAZ8;

        public MasterAccessZone()
        {
        }

        public int ControllerID
        {
            get { return this._ControllerID; }
            set { this._ControllerID = value; }
        }

        public int MasterAccessZoneID
        {
            get { return this._MasterAccessZoneID; }
            set { this._MasterAccessZoneID = value; }
        }

        public int MasterAccessZoneIndex
        {
            get { return this._MasterAccessZoneIndex; }
            set { this._MasterAccessZoneIndex = value; }
        }

        public bool Tag
        {
            get { return this._Tag; }
            set { this._Tag = value; }
        }

        public bool Alert
        {
            get { return this._Alert; }
            set { this._Alert = value; }
        }

        public short SAZ1
        {
            get { return this._SAZ1; }
            set { this._SAZ1 = value; }
        }

        public short SAZ2
        {
            get { return this._SAZ2; }
            set { this._SAZ2 = value; }
        }

        public short SAZ3
        {
            get { return this._SAZ3; }
            set { this._SAZ3 = value; }
        }

        public short SAZ4
        {
            get { return this._SAZ4; }
            set { this._SAZ4 = value; }
        }

        public short SAZ5
        {
            get { return this._SAZ5; }
            set { this._SAZ5 = value; }
        }

        public short SAZ6
        {
            get { return this._SAZ6; }
            set { this._SAZ6 = value; }
        }

        public short SAZ7
        {
            get { return this._SAZ7; }
            set { this._SAZ7 = value; }
        }

        public short SAZ8
        {
            get { return this._SAZ8; }
            set { this._SAZ8 = value; }
        }
    }
}
