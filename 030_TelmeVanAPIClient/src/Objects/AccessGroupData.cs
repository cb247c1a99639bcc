/*
 * Holds an access group's ID and name as a simple value object.
 */
namespace TelmeVan.APIClient.Objects
{
    public class AccessGroupData
    {
        public int AccessGroupID { get; set; }

        public string AccessGroupName { get; set; }

        public AccessGroupData(
            int accessGroupdID,
            string accessGroupName )
        {
            AccessGroupID = accessGroupdID;
            AccessGroupName = accessGroupName;
        }

        /// <summary>
        /// Returns only the name, so string formatting and display show the group name rather than
        /// the type name.
        /// </summary>
        public override string ToString()
        {
            return AccessGroupName;
        }
    }
}
