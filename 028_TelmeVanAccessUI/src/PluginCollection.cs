using System;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Data;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The devices under a node of the device-driver tree: each is a plug-in device
    /// (<see cref="Plugin"/>) of the node's plug-in namespace.
    /// </summary>
    public class PluginCollection : AccessBOCollection
    {
        /// <param name="nodeCurrent">The device-driver node.</param>
        /// <param name="maxIndex">The most devices the node may hold.</param>
        public PluginCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        /// <summary>
        /// Adds a device of the node's namespace under the next free plug-in device id; null when
        /// no id is left.
        /// </summary>
        public override object AddChild()
        {
            Plugin added = null;
            try
            {
                int nextId = FindNextDatabaseID("PluginDevice", "Node_ID");
                if (nextId != -1)
                {
                    added = new Plugin((short)nextId, Link.UiId, this);
                    Add(added);
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                var wrapped = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
                if (AppContext.One.ExHandler.Handle(wrapped))
                {
                    throw wrapped;
                }
            }
            return added;
        }
    }
}
