/*
 * Holds a tree of plug-in devices and saves it to the database. Parse builds the tree from one
 * <node> element of a plug-in's <addnodes> document, reading nested <node> elements as Children.
 * DbCreate then stores the node, its plug-in configuration and any group permissions. When asked,
 * it does the same for every descendant, each under its parent's new node id.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.PluginManager.Objects
{
    /// <summary>A device found by a plug-in's discovery, with the devices under it.</summary>
    public class PluginNode
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public short Namespace_ID { get; set; }
        public short ParentNamespace_ID { get; set; }
        public bool IsCollection { get; set; }

        /// <summary>The device's configuration, as the plug-in stores it.</summary>
        public XElement Configuration { get; set; }

        public List<PluginNode> Children { get; } = new List<PluginNode>();

        /// <summary>
        /// Stores the device as a node under its parent node, with its configuration (table
        /// PluginDevice) and the groups' permissions given; with its children when asked.
        /// </summary>
        /// <returns>The new node's id.</returns>
        public short DbCreate(short parentNodeId, bool withChildren, Dictionary<int, GroupHardwareSecurity> groupSecurity)
        {
            // Node.Create must come first, because its returned id is needed by the device row,
            // the permission rows and the children.
            short nodeId = Node.Create(Name, Description, Namespace_ID, ParentNamespace_ID, parentNodeId);
            // A node without configuration gets no PluginDevice row; otherwise its element becomes
            // the root of a new document.
            if (Configuration != null)
                PluginDevice.Create(Namespace_ID, nodeId, new XDocument(Configuration));
            // A null or empty permission map skips the data context entirely.
            if (groupSecurity != null && groupSecurity.Count > 0)
            {
                using (IPremisysDataContext db = PremisysDataContextWrapper.DataContext)
                {
                    // One GroupFilterHardware row is queued per group key, and all of them are
                    // saved by the single SubmitChanges after the loop.
                    foreach (KeyValuePair<int, GroupHardwareSecurity> group in groupSecurity)
                    {
                        GroupHardwareSecurity s = group.Value;
                        db.GroupFilterHardwares.InsertOnSubmit(new GroupFilterHardware
                        {
                            Group_ID = group.Key, NameSpace_ID = Namespace_ID, Database_ID = nodeId,
                            ViewPermissionAllow = s.ViewAllow, ViewPermissionDeny = s.ViewDeny,
                            AddPermissionAllow = s.AddAllow, AddPermissionDeny = s.AddDeny,
                            DeletePermissionAllow = s.DeleteAllow, DeletePermissionDeny = s.DeleteDeny,
                            ViewActionsPermissionAllow = s.ViewActionsAllow, ViewActionsPermissionDeny = s.ViewActionsDeny,
                            IsInherited = s.IsInherited
                        });
                    }
                    db.SubmitChanges();
                }
            }
            // Each child is stored under this node's new id with the same permissions and
            // withChildren true, so the whole subtree is written depth first.
            if (withChildren)
            {
                foreach (PluginNode child in Children)
                    child.DbCreate(nodeId, true, groupSecurity);
            }
            return nodeId;
        }

        /// <summary>Reads one &lt;node&gt; element of an &lt;addnodes&gt; document, with its children.</summary>
        public static PluginNode Parse(XElement node)
        {
            // A missing name or description gives null, and a missing namespaceid or
            // parentnamespaceid makes the int cast throw. IsCollection is true only for the text
            // "true" in any case, so "1" gives false. Configuration is the first child element, so
            // <configuration><cfg/></configuration> yields <cfg/>.
            var result = new PluginNode
            {
                Name = (string)node.Element("name"),
                Description = (string)node.Element("description"),
                Namespace_ID = (short)(int)node.Element("namespaceid"),
                ParentNamespace_ID = (short)(int)node.Element("parentnamespaceid"),
                IsCollection = string.Equals((string)node.Element("iscollection"), bool.TrueString, StringComparison.OrdinalIgnoreCase),
                Configuration = node.Element("configuration")?.Elements().FirstOrDefault()
            };
            // Only direct <node> elements of <children> are read, each parsed recursively.
            var children = node.Element("children");
            if (children != null)
                result.Children.AddRange(children.Elements("node").Select(Parse));
            return result;
        }
    }
}
