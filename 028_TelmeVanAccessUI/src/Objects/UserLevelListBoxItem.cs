/*
 * Holds a user level's name and short ID together; ToString returns the name, so a list control
 * showing items by ToString displays the name while the ID stays attached.
 */
namespace TelmeVan.AccessUI.Objects
{
    public class UserLevelListBoxItem
    {
        private short _UserLevelID;
        private string _Name;

        public UserLevelListBoxItem(string ULName, short ULID)
        {
            _Name = ULName;
            _UserLevelID = ULID;
        }

        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        public short UserLevelID
        {
            get { return _UserLevelID; }
            set { _UserLevelID = value; }
        }

        /// <summary>
        /// A null name from the constructor or setter is returned as null.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
    }
}
