/*
 * Lists global trigger procedures up to a cap. The cap is MaxIndex, supplied by the
 * "SCPProcedures" lookup when the collection is built from a parent. The menu and AddChild both
 * check that cap. New procedures take the next GlobalProcedure_ID. DeleteAll rebuilds the child
 * nodes from the database, deletes every node that is not system-generated, and collects the
 * merged download change result.
 */
using System;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Properties;

namespace TelmeVan.AccessUI.Collections.Global
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    /// <summary>
    /// Collection of global trigger procedures; the cap comes from the "SCPProcedures" lookup.
    /// </summary>
    public class TriggerProcedureCollection : GlobalHWCollection
    {
        public override int MenuMask
        {
            get
            {
                // Paste is always offered. With MaxIndex 10 and Count 10, the mask is Paste and
                // DeleteAll, without AddNew.
                int mask = (int)NodeMenuItems.Paste;
                if (Count < MaxIndex)
                    mask |= (int)NodeMenuItems.AddNew;
                if (Count > 0)
                    mask |= (int)NodeMenuItems.DeleteAll;
                return mask;
            }
        }

        public TriggerProcedureCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public TriggerProcedureCollection(short databaseId, object parent)
            : base(databaseId, parent, "SCPProcedures")
        {
            ReadCreateIfAbsent();
        }

        public override object AddChild()
        {
            // Thrown outside the try, so this limit error bypasses HandleAddChildException.
            if (Count >= MaxIndex)
                throw new TelmeVan.Data.AddChildLimitExceededException(Resources.ProceduresLimitExceededMsg);

            TriggerProcedure procedure = null;
            try
            {
                int databaseId = FindNextDatabaseID("GlobalProcedure", "GlobalProcedure_ID");
                // An id of -1 leaves the procedure null, and nothing is added.
                if (databaseId != -1)
                {
                    procedure = new TriggerProcedure((short)databaseId, this);
                    Add(procedure);
                }
            }
            catch (Exception exception)
            {
                HandleAddChildException(exception);
            }
            return procedure;
        }

        protected override void DeleteChildren()
        {
            // Detaches and drops the current child nodes, then reads them fresh, so the loop works
            // on the database's current set.
            Link.Children.ForEach(linkNode => linkNode.Parent = null);
            Link.Children.Clear();
            ReadCollectionObjects(null);
            // A new result for each call. It merges the result of each procedure deletion.
            _changeResult = new DownloadChangeResult();
            foreach (LinkNode child in Link.Children)
            {
                // System-generated procedures are kept.
                if (!child.IsSystemGenerated)
                    _changeResult.MergeChangeResult(TriggerProcedure.Delete(child));
            }
            // Runs only after all the deletions have been merged.
            RemoveLinkNodeReferences();
        }
    }
}
