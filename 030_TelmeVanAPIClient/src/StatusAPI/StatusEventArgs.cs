namespace TelmeVan.APIClient.StatusAPI
{
    using System.Runtime.Serialization;

    /// <summary>
    /// One status message of the StatusAPI callback: its kind, the nodes it is about and the
    /// attribute lists, whose layout depends on the kind (see StatusService).
    /// </summary>
    [DataContract(Name = "StatusEventArgs", Namespace = "http://schemas.datacontract.org/2004/07/TelmeVan.API.Objects")]
    public partial class StatusEventArgs : IExtensibleDataObject
    {
        public ExtensionDataObject ExtensionData { get; set; }

        [DataMember]
        public StatusMessageType MessageType { get; set; }

        [DataMember]
        public Node[] Node { get; set; }

        [DataMember]
        public int[] IntStatusAttribs { get; set; }

        [DataMember]
        public short[] ShortStatusAttribs { get; set; }

        [DataMember]
        public bool[] BooleanStatusAttribs { get; set; }

        [DataMember]
        public string[] StringStatusAttribs { get; set; }
    }

    /// <summary>
    /// A node as the StatusAPI sends it; members this client does not read stay in ExtensionData.
    /// </summary>
    [DataContract(Name = "Node", Namespace = "http://schemas.datacontract.org/2004/07/TelmeVan.API.Objects")]
    public partial class Node : IExtensibleDataObject
    {
        public ExtensionDataObject ExtensionData { get; set; }

        [DataMember]
        public short NamespaceId { get; set; }

        [DataMember]
        public short NodeId { get; set; }

        [DataMember]
        public short? ParentNamespaceId { get; set; }

        [DataMember]
        public short? ParentNodeId { get; set; }

        [DataMember]
        public AccessObjectType ObjectType { get; set; }
    }
}
