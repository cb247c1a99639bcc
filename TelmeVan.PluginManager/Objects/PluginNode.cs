using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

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

        /// <summary>Reads one &lt;node&gt; element of an &lt;addnodes&gt; document, with its children.</summary>
        public static PluginNode Parse(XElement node)
        {
            var result = new PluginNode
            {
                Name = (string)node.Element("name"),
                Description = (string)node.Element("description"),
                Namespace_ID = (short)(int)node.Element("namespaceid"),
                ParentNamespace_ID = (short)(int)node.Element("parentnamespaceid"),
                IsCollection = string.Equals((string)node.Element("iscollection"), bool.TrueString, StringComparison.OrdinalIgnoreCase),
                Configuration = node.Element("configuration")?.Elements().FirstOrDefault()
            };
            var children = node.Element("children");
            if (children != null)
                result.Children.AddRange(children.Elements("node").Select(Parse));
            return result;
        }
    }
}
