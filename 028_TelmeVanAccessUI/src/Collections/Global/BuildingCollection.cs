using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common;
using TelmeVan.Data;
using TelmeVan.Premisys;
using Building = TelmeVan.AccessUI.Objects.Global.Building;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Collection of buildings under the facility security configuration, with ids in the short
    /// range.
    /// </summary>
    public class BuildingCollection : AccessBOCollection
    {
        public BuildingCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
            ShowPermissionsTab = false;
        }

        /// <summary>
        /// The "MaxShort" lookup key ties the id upper bound to short.MaxValue, matching the count
        /// check in MenuMask.
        /// </summary>
        public BuildingCollection(short databaseId, object parent) : base(databaseId, parent, "MaxShort")
        {
            ReadCreateIfAbsent();
            ShowPermissionsTab = false;
        }

        /// <summary>
        /// Modify is always allowed, even with no buildings; add stops once the count reaches
        /// short.MaxValue, e.g. 32767 buildings.
        /// </summary>
        public override int MenuMask
        {
            get
            {
                var menuMask = (int) MenuController.MenuPostionAllowedInCollection.ModifyItemAllowed;
                // add new item is allowed is count is not MAX compared to what is in the database. This value is what will be given to a parent accesstreenode.
                if (Count < short.MaxValue)
                {
                    menuMask |= (int) MenuController.MenuPostionAllowedInCollection.AddItemAllowed;
                }
                // delete and modify item are allowed if there is at least one item to delete and the items are even added.
                if (Count > 0)
                {
                    menuMask |= (int) MenuController.MenuPostionAllowedInCollection.ModifyItemAllowed;
                    menuMask |= (int) MenuController.MenuPostionAllowedInCollection.DeleteItemAllowed;
                }
                return menuMask;
            }
        }

        public override object AddChild()
        {
            Building addedBuilding = null;
            try
            {
                using (new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // first find the next next available hardware ID and make sure we didn't redefined MAX
                    var nextBuildingId = FindNextDatabaseID("Building", "Building_Id");
                    // A result of -1 means no free id is left, so nothing is added and null is
                    // returned.
                    if (nextBuildingId != -1)
                    {
                        // then create that building
                        addedBuilding = new Building((short)nextBuildingId, this);

                        // Add the building to the to site collection
                        Add(addedBuilding);
                    }
                }
            }
            catch (IDDataException ex)
            {
                // Rethrow only when the handler asks for it; otherwise null is returned to the
                // caller.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Other failures are wrapped so callers see a single add-child exception type
                // carrying the original as inner exception.
                var ourEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
                if (AppContext.One.ExHandler.Handle(ourEx))
                {
                    throw ourEx;
                }
            }
            return addedBuilding;
        }

        /// <summary>
        /// The connection argument is not used, which is why DeleteChildren passes null.
        /// </summary>
        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            // read objects does not take a connection
            Link.Children.Clear();

            // this comes back ordered by site first then site child objects, including hardware, then site child objects, in the case of expiration times
            //  this was written this way to alleviate the issue of headertable, child hardware, and child expiration having to check for double or multiple entries.
            var hardwareBuildingObjects = LinkNode.GetObjectsHWExt(Link);
            Link.Children.AddRange(hardwareBuildingObjects);
        }

        /// <summary>
        /// Child links are rebuilt from Link.Children, so the collection's own items are dropped
        /// after reading.
        /// </summary>
        protected override void ReadCollectionObjectsAfter()
        {
            // child links can be cleared afterwards
            Clear();
        }

        /// <summary>
        /// Children are reread first so that every stored building gets deleted, not just the ones
        /// currently loaded.
        /// </summary>
        protected override void DeleteChildren()
        {
            // null the parents and clear the child collection
            Link.Children.ForEach(linkNode => { linkNode.Parent = null; });
            Link.Children.Clear();
            // refresh the children objects
            ReadCollectionObjects(null);
            // set the parents, this is a hazard because the ID returned by the stored procedure is a different type for some and just an int int for others.
            for (var index = Link.Children.Count - 1; index >= 0; index--)
            {
                var linkNode = Link.Children[index];
                if (linkNode.AccessObjectLink == null)
                {
                    linkNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(linkNode);
                }
                // delete and (which will call remove)
                linkNode.AccessObjectLink.Delete();
            }
            // null the parents and clear the child collection          
            Link.Children.ForEach(linkNode => { linkNode.Parent = null; });
            Link.Children.Clear();
        }
    }
}
