/*
 * Serializable record of an access group: a name, a description, and short IDs for the group and
 * its site.
 */
namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDAccessGroup
    {
        [DataMember]
        public string Name { get; set; }
        [DataMember]
        public string Description { get; set; }
        [DataMember]
        public short AccessGroupID { get; set; }
        [DataMember]
        public short SiteID { get; set; }
    }
}
