/*
 * Wraps a Node for list binding and copies its id, name and description at construction; the two
 * constants name the NodeId and Name properties for use as selection and display paths.
 */
using TelmeVan.Access.Common;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.Helper
{
    public class NodeListItem<T> where T : AccessBO
    {
        internal const string SelectedValuePath = "NodeId";

        internal const string DisplayMemberPath = "Name";

        public Node Node { get; set; }

        public short NodeId { get; private set; }

        public string Name { get; private set; }

        internal string Description { get; private set; }

        internal T AccessObject { get; set; }

        public NodeListItem(Node node)
        {
            Node = node;
            NodeId = node.Node_ID;
            Name = node.Name;
            Description = node.Description;
        }

        /// <summary>
        /// Refreshes only Name and Description from an edited object; Node and NodeId keep their
        /// construction values.
        /// </summary>
        internal void UpdateInfoFromObject(T accessObject)
        {
            Name = accessObject.Name;
            Description = accessObject.Description;
        }
    }
}
