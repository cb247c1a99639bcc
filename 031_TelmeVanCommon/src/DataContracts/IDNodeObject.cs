using System;
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    /// <summary>A node of the hardware tree: the base object with its place in the tree.</summary>
    [DataContract]
    public class IDNodeObject : IDBaseObject
    {
        [DataMember]
        public virtual Int16? ParentID { get; set; }

        [DataMember]
        public virtual Int16 NamespaceID { get; set; }

        [DataMember]
        public virtual Int16? ParentNamespaceID { get; set; }

        [DataMember]
        public virtual string UI_ID { get; set; }

        [DataMember]
        public virtual string Parent_UI_ID { get; set; }

        [DataMember]
        public virtual Int16? SubTypeID { get; set; }
    }
}
