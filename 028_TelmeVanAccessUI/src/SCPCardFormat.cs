/*
 * Holds one pairing of an SCP id with a card format id, plus its MercuryIndex, name, description
 * and two status flags. The constructor sets the five identifying values, while both statuses keep
 * their defaults, Unassigned and Unchecked, until a caller changes them through the properties,
 * which store values without checks.
 */
namespace TelmeVan.AccessUI
{
    public class SCPCardFormat
    {
        public enum AssignedStatus
        {
            Assigned = 0,
            Unassigned = 1
        }

        /// <summary>
        /// Checking and Unchecking lie between Checked and Unchecked, but nothing in this class
        /// moves a value from one state to another.
        /// </summary>
        public enum CheckedStatus
        {
            Checked = 0,
            Checking = 1,
            Unchecked = 2,
            Unchecking = 3
        }

        public AssignedStatus AssignStatus
        {
            get { return _AssignStatus; }
            set { _AssignStatus = value; }
        }

        public CheckedStatus CheckStatus
        {
            get { return _CheckStatus; }
            set { _CheckStatus = value; }
        }

        public int ScpId
        {
            get { return _ScpId; }
            set { _ScpId = value; }
        }

        public int CardFormatId
        {
            get { return _CardFormatId; }
            set { _CardFormatId = value; }
        }

        public int MercuryIndex
        {
            get { return _MercuryIndex; }
            set { _MercuryIndex = value; }
        }

        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        public string Description
        {
            get { return _Description; }
            set { _Description = value; }
        }

        private AssignedStatus _AssignStatus = AssignedStatus.Unassigned;
        private CheckedStatus _CheckStatus = CheckedStatus.Unchecked;
        /// <summary>
        /// The constructor overwrites these -1 defaults, so -1 remains only if passed in.
        /// </summary>
        private int _ScpId = -1;
        private int _CardFormatId = -1;
        private int _MercuryIndex = -1;
        private string _Name = string.Empty;
        private string _Description = string.Empty;

        public SCPCardFormat(int scpId, int cardFormatId, int mercuryIndex, string name, string description)
        {
            _ScpId = scpId;
            _CardFormatId = cardFormatId;
            _MercuryIndex = mercuryIndex;
            // Strings are stored as given, so a null argument replaces the empty-string default.
            _Name = name;
            _Description = description;
        }
    }
}
