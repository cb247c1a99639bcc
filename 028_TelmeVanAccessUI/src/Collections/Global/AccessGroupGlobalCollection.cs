using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Objects.Local;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Resolver;
using Constant = TelmeVan.Access.Common.Constant;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Site-wide access groups under the "AccessGroups" node, with a menu that depends on reader
    /// count and free space.
    /// </summary>
    public class AccessGroupGlobalCollection : GlobalHWCollection
    {
        #region Public Common Properties

        public AccessGroupGlobal this[Int32 index]
        {
            get { return (AccessGroupGlobal)List[index]; }
            set { List[index] = value; }
        }

        #endregion

        #region Public Override Proprties

        public override Int32 MenuMask
        {
            get
            {
                // Example: 3 children, room for more, and 2 readers gives 1|4|2|32 = 39; with no
                // readers or a full list, bit 1 is left off.
                Int32 menuMask = 0;
                Int32 countReaders = 0;
                Int32 items = 2 | 32;

                // The readers are counted from the database each time the mask is read, so adding
                // stays disabled until at least one reader exists.
                using (PremisysDataContext _context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    countReaders = _context.AccessControlReaders.Count();
                }
                // Adding is offered only while the count is below MaxIndex and at least one reader
                // exists.
                if (_linkNode.Children.Count < MaxIndex &&
                        countReaders > 0)
                    menuMask = menuMask | 1;

                // Bit 4 is set only when there is at least one child to act on.
                if (_linkNode.Children.Count > 0)
                    menuMask = menuMask | 4;

                menuMask = menuMask | items;
                return menuMask;
            }
        }

        #endregion

        #region Constructor

        /// <summary>
        /// MANDATORY: Used for lazy initializing - creating a children where 
        /// only a linkNode is given and collection child object have not been
        /// instantiated yet
        /// </summary>
        /// <param name="nodeCurrent">a link that references this collection node</param>
        /// <param name="maxIndex">a type of collection (access, input or output)</param>
        public AccessGroupGlobalCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        /// <summary>
        /// MANDATORY: Used for instantiating object with data (and eventually create
        /// objects if they do not exist) so this collection can also be parent
        /// (linkNode should not to be created)
        /// </summary>
        /// <param name="databaseId">database controller Id</param>
        /// <param name="parent">Parent object</param>
        public AccessGroupGlobalCollection(Int16 databaseId, Object parent)
            : base(databaseId, parent, "AccessGroups")
        {
            ReadCreateIfAbsent();
        }

        #endregion

        #region Privates Methods

        /// <summary>
        /// Rebuilds the child list from the database and then deletes only the groups the operator
        /// may both access and download; all other groups stay in the list.
        /// </summary>
        protected override void DeleteChildren()
        {
            //To improve performance, we clear collection of children, then requery from database
            // to get updated collection, then delete children.
            List<LinkNode> removeList = new List<LinkNode>();

            //Remove parent link in each child then clear collection
            Link.Children.ForEach(linkNode => linkNode.Parent = null);
            // Parents are detached before clearing, so the old nodes no longer point at this
            // collection.
            Link.Children.Clear();

            //Reread AccessBO child list from database
            ReadCollectionObjects(null);

            // A new result object for each run, so only this deletion's download changes are
            // merged.
            _changeResult = new DownloadChangeResult();

            foreach (LinkNode linkNode in Link.Children)
            {
                // Both permissions are required; a group missing either one is neither deleted nor
                // removed.
                if (linkNode.UserHasPermission(AccessPermissionType.Access) &&
                        linkNode.UserHasPermission(AccessPermissionType.Download))
                {
                    removeList.Add(linkNode);

                    DownloadChangeResult result = AccessGroupGlobal.Delete(linkNode);
                    _changeResult.MergeChangeResult(result);
                }
            }
            //Reset parent link for each children that will be deleted.
            Link.Children.ForEach(linkNode =>
                                                    {
                                                        // Only the deleted nodes are detached; the groups
                                                        // that were kept keep their parent.
                                                        if (removeList.Contains(linkNode))
                                                            linkNode.Parent = null;
                                                    });

            //Remove children from list.
            Link.Children.RemoveAll(linkNode => removeList.Contains(linkNode));
        }

        #endregion

        #region Public Override Methods

        /// <summary>
        /// Adds a new child to a collection. 
        /// Usually, this is called only if the user explicitly chooses to add a new child.
        /// All methods in this function should call the base.Add after creating 
        /// the new child item. See the LinkNodeEditableCollection class for more details.
        /// </summary>
        public override object AddChild()
        {
            AccessGroupGlobal addedChild = null;
            try
            {
                Int32 nextDatabaseId;
                // The next free AccessGroup_ID comes from the AccessGroup table; -1 means none is
                // free.
                nextDatabaseId = FindNextDatabaseID("AccessGroup", "AccessGroup_ID");
                if (nextDatabaseId != -1)
                {
                    addedChild = new AccessGroupGlobal(nextDatabaseId, this);
                    base.Add(addedChild);
                }
            }
            catch (IDDataException dataExeception)
            {
                // Data errors are rethrown only when the handler asks for it; otherwise null is
                // returned.
                if (AppContext.One.ExHandler.Handle(dataExeception))
                {
                    throw;
                }
            }
            catch (Exception exception)
            {
                // Other failures are wrapped as an add-child exception; they are not traced here.
                AccessAddChildException childException =
                    new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, exception);
                if (AppContext.One.ExHandler.Handle(childException))
                {
                    throw childException;
                }
            }
            return addedChild;
        }

        #endregion
    }
}
