/*
 * Describes one namespace entry: a UI identifier, type and child names, optional filter, drag-drop
 * and monitor-default flags, a tree type, and two required tree-node and collection flags. Only
 * the constructor sets these values.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class NameSpaceTable
    {
        /// <summary>
        /// filterable, dragDrop and monitorDefault are bool?, while isTreeNode and isCollection are
        /// plain bool, so only the first three can be left unknown. Swapping two adjacent flags of
        /// the same type at a call site still compiles.
        /// </summary>
        public NameSpaceTable(
            int nameSpaceId,
            [Localizable(false)]
            string uiId,
            string typeName,
            string childName,
            bool? filterable,
            bool? dragDrop,
            bool? monitorDefault,
            int treeType,
            bool isTreeNode,
            bool isCollection)
        {
            NameSpaceId = nameSpaceId;
            UIId = uiId;
            TypeName = typeName;
            ChildName = childName;
            Filterable = filterable;
            DragDrop = dragDrop;
            MonitorDefault = monitorDefault;
            TreeType = treeType;
            IsTreeNode = isTreeNode;
            IsCollection = isCollection;
        }

        public int NameSpaceId { get; private set; }
        public string UIId { get; private set; }
        public string TypeName { get; private set; }
        public string ChildName { get; private set; }
        public bool? Filterable { get; private set; }
        public bool? DragDrop { get; private set; }
        public bool? MonitorDefault { get; private set; }
        public int TreeType { get; private set; }
        public bool IsTreeNode { get; private set; }
        public bool IsCollection { get; private set; }
    }
}
