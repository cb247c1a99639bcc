/*
 * Copies a Premisys node's namespace and node IDs, name, description, modification time, parent
 * link and UI ID into a data-contract object. Unlike the other objects here, it does not derive
 * from ApiBaseObject and reads everything in its constructor. Its object type comes from its
 * namespace number.
 */
using TelmeVan.API.Enums;
using TelmeVan.Premisys;
using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Node
    {
        [DataMember] public short NamespaceId { get; private set; }
        [DataMember] public short NodeId { get; private set; }
        [DataMember] public string Name { get; private set; }
        [DataMember] public string Description { get; private set; }
        [DataMember] public DateTime ModifiedTime { get; private set; }
        [DataMember] public short? ParentNodeId { get; private set; }
        [DataMember] public short? ParentNamespaceId { get; private set; }
        [DataMember] public string UiId { get; private set; }
        [DataMember] public AccessObjectType ObjectType { get; private set; }

        public Node(Premisys.Node node)
        {
            NamespaceId = node.NameSpace_ID;
            NodeId = node.Node_ID;
            Name = node.Name;
            Description = node.Description;
            ModifiedTime = node.Modified_TimeStamp;
            ParentNodeId = node.Parent_Node_ID;
            ParentNamespaceId = node.Parent_NameSpace_ID;
            UiId = node.UI_ID;
            // The namespace ID is cast to AccessObjectType, so namespace 3 becomes
            // (AccessObjectType)3. Unknown is set first and again in the catch, so an exception
            // from the cast leaves ObjectType as Unknown.
            ObjectType = AccessObjectType.Unknown;
            try
            {
                ObjectType = (AccessObjectType)NamespaceId;
            }
            catch (Exception) { ObjectType = AccessObjectType.Unknown; }
        }
    }
}
