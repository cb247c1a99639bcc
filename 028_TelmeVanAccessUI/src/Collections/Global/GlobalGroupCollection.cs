/*
 * Abstract base for the global group collections; beyond pass-through constructors to
 * GlobalMonitorControlCollection it adds only DeleteChildren. DeleteChildren deletes every stored
 * group under the link node and leaves the node with no children. Its subclasses call Read or
 * ReadCreateIfAbsent themselves.
 */
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
using LogHelper;
using TelmeVan.AccessUI.Exceptions;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Shared.Properties;
using TelmeVan.Data;
using TelmeVan.DataAdapter.Shared;

namespace TelmeVan.AccessUI.Collections.Global
{
    public abstract class GlobalGroupCollection : GlobalMonitorControlCollection
    {
        #region constructors

        public GlobalGroupCollection(LinkNode nodeCurrent, int maxIndex)
          : base(nodeCurrent, maxIndex)
        {

        }
        public GlobalGroupCollection(int databaseId, object parent, string maxIndexLookupKey)
          : base(databaseId, parent, maxIndexLookupKey)
        {
        }

        #endregion

        #region protected functions

        /// <summary>
        /// Detaches and clears the current child nodes, then re-reads, so the loop sees only what
        /// ReadCollectionObjects puts back into Link.Children. Each GlobalGroup.Delete result is
        /// merged into a fresh _changeResult. Unlike the trigger collections, no child is skipped
        /// as system generated.
        /// </summary>
        protected override void DeleteChildren()
        {
            //Assume that parent handles all underlying xml deletion.
            //Children are cleared without device side effect.
            Link.Children.ForEach(delegate (LinkNode linkNode)
            {
                linkNode.Parent = null;
            });

            Link.Children.Clear();
            ReadCollectionObjects(null);
            _changeResult = new DownloadChangeResult();

            //Iterate the retrieved collection of children and delete each global group
            foreach (LinkNode child in Link.Children)
                _changeResult.MergeChangeResult(GlobalGroup.Delete(child));

            // The re-read nodes are detached and cleared the same way after their deletion.
            Link.Children.ForEach(delegate (LinkNode linkNode)
            {
                linkNode.Parent = null;
            });
            Link.Children.Clear();
        }

        #endregion
    }
}
