/*
 * Holds one access zone row as plain data: its ID, index, name, owning controller, Tag and Alert
 * flags, sixteen short values Reader1TZ to Reader16TZ, and a UsedByDoorGroup flag. Every property
 * reads and writes its backing field directly, with no validation, range checks or change
 * tracking. The constructor sets nothing, so callers fill the object after creating it, and the
 * class itself never touches the database.
 */
namespace VelocityDoorGroups.AccessZones
{
    internal class AccessZone
    {
        /// <summary>
        /// No field has an initializer, so a fresh zone reports ID 0 and index 0 rather than the -1
        /// that CredentialConflict starts with. Code that tests for an unset zone cannot rely on a
        /// negative ID.
        /// </summary>
        private int _AccessZoneID;

        private int _AccessZoneIndex;

        /// <summary>
        /// The name stays null, not empty, until it is assigned, so callers that format or compare
        /// it must expect null.
        /// </summary>
        private string _AccessZoneName;

        private int _ControllerID;

        private bool _Tag;

        private bool _Alert;

        /// <summary>
        /// Reader1TZ through Reader16TZ are sixteen separate shorts rather than an array. Code that
        /// walks them by reader number has to map each number to its property by hand, and all of
        /// them start at 0.
        /// </summary>
        private short _Reader1TZ;

        private short _Reader2TZ;

        private short _Reader3TZ;

        private short _Reader4TZ;

        private short _Reader5TZ;

        private short _Reader6TZ;

        private short _Reader7TZ;

        private short _Reader8TZ;

        private short _Reader9TZ;

        private short _Reader10TZ;

        private short _Reader11TZ;

        private short _Reader12TZ;

        private short _Reader13TZ;

        private short _Reader14TZ;

        private short _Reader15TZ;

        private short _Reader16TZ;

        /// <summary>
        /// UsedByDoorGroup starts false and changes only when a caller sets it; nothing here
        /// derives it from the other fields.
        /// </summary>
        private bool _UsedByDoorGroup;

        public AccessZone()
        {
        }

        public int AccessZoneID
        {
            get { return this._AccessZoneID; }
            set { this._AccessZoneID = value; }
        }

        public int AccessZoneIndex
        {
            get { return this._AccessZoneIndex; }
            set { this._AccessZoneIndex = value; }
        }

        public string AccessZoneName
        {
            get { return this._AccessZoneName; }
            set { this._AccessZoneName= value; }
        }

        public int ControllerID
        {
            get { return this._ControllerID; }
            set { this._ControllerID = value; }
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

        public short Reader1TZ
        {
            get { return this._Reader1TZ; }
            set { this._Reader1TZ = value; }
        }

        public short Reader2TZ
        {
            get { return this._Reader2TZ; }
            set { this._Reader2TZ = value; }
        }

        public short Reader3TZ
        {
            get { return this._Reader3TZ; }
            set { this._Reader3TZ = value; }
        }

        public short Reader4TZ
        {
            get { return this._Reader4TZ; }
            set { this._Reader4TZ = value; }
        }

        public short Reader5TZ
        {
            get { return this._Reader5TZ; }
            set { this._Reader5TZ = value; }
        }

        public short Reader6TZ
        {
            get { return this._Reader6TZ; }
            set { this._Reader6TZ = value; }
        }

        public short Reader7TZ
        {
            get { return this._Reader7TZ; }
            set { this._Reader7TZ = value; }
        }

        public short Reader8TZ
        {
            get { return this._Reader8TZ; }
            set { this._Reader8TZ = value; }
        }

        public short Reader9TZ
        {
            get { return this._Reader9TZ; }
            set { this._Reader9TZ = value; }
        }

        public short Reader10TZ
        {
            get { return this._Reader10TZ; }
            set { this._Reader10TZ = value; }
        }

        public short Reader11TZ
        {
            get { return this._Reader11TZ; }
            set { this._Reader11TZ = value; }
        }

        public short Reader12TZ
        {
            get { return this._Reader12TZ; }
            set { this._Reader12TZ = value; }
        }

        public short Reader13TZ
        {
            get { return this._Reader13TZ; }
            set { this._Reader13TZ = value; }
        }

        public short Reader14TZ
        {
            get { return this._Reader14TZ; }
            set { this._Reader14TZ = value; }
        }

        public short Reader15TZ
        {
            get { return this._Reader15TZ; }
            set { this._Reader15TZ = value; }
        }

        public short Reader16TZ
        {
            get { return this._Reader16TZ; }
            set { this._Reader16TZ = value; }
        }

        public bool UsedByDoorGroup
        {
            get { return this._UsedByDoorGroup; }
            set { this._UsedByDoorGroup = value; }
        }
    }
}
