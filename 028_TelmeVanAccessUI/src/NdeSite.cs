/*
 * Represents an NDE site node as an access business object, storing its own row in the NdeSites
 * table and relying on the AccessBO base for the shared node record. Create, Read, Update and
 * Delete all follow one error pattern: a typed data exception goes to the application handler and
 * is rethrown only if the handler asks for it. Any other exception is traced, wrapped in the
 * matching typed exception and handled the same way; otherwise the method returns normally. Delete
 * cascades to lock and gateway children, and static helpers compare the NDE site names and
 * premises site names the current user may see.
 */
using System;
using System.Collections.Generic;
using System.Data.Linq.SqlClient;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    public class NdeSite : AccessBO
    {
        /// <summary>
        /// Holds the child collections registered by ChildrenInit; only the id/parent constructor
        /// fills it.
        /// </summary>
        private List<IAccessBOBase> _accessBoBaseCollection;
        private NdeLockCollection _ndeLockCollection;
        private GatewayCollection _gatewayCollection;

        /// <summary>
        /// Loads the node, creating it if absent, and then builds the lock and gateway child
        /// collections that hang under the site.
        /// </summary>
        public NdeSite(int id, object parent) : base(id, parent)
        {
            ReadCreateIfAbsent();
            ChildrenInit();
        }

        /// <summary>
        /// Builds from an existing tree link and only reads; no child collections are created on
        /// this path.
        /// </summary>
        public NdeSite(LinkNode linkNode) : base(linkNode)
        {
            Read();
        }

        public override int MenuMask
        {
            get { return (int)AccessMenuMask.PropDeleteSeparator; }
        }

        /// <summary>
        /// Resolved on each access from the children of the link node, not from the
        /// _ndeLockCollection field.
        /// </summary>
        public NdeLockCollection NdeSiteLocksCollection
        {
            get { return LinkNodeManager.GetCollectionFromChildren<NdeLockCollection>(_linkNode); }
        }

        private void ChildrenInit()
        {
            _accessBoBaseCollection = new List<IAccessBOBase>();

            _ndeLockCollection = new NdeLockCollection(this);
            AddChildCollection(_ndeLockCollection);

            _gatewayCollection = new GatewayCollection(this);
            AddChildCollection(_gatewayCollection);
        }

        private void AddChildCollection(IAccessBOBase iBoBase)
        {
            // Null collections are ignored, so the list only ever holds real child collections.
            if (iBoBase != null) _accessBoBaseCollection.Add(iBoBase);
        }

        /// <summary>
        /// Inserts the NdeSites row keyed by Node_ID before base.Create, then links the node under
        /// the parent collection's link. Parent must be an AccessBOCollection; any other type
        /// throws an InvalidCastException that is wrapped as a CreateDataException.
        /// </summary>
        public override void Create()
        {
            try
            {
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    context.NdeSites.InsertOnSubmit(new Premisys.NdeSite() { NDE_SITE_ID = Node_ID });
                    context.SubmitChanges();
                }

                // With a ChildName of "NDE Site" and Node_ID 12, this gives "NDE Site(ID: 12)".
                Name = string.Format("{0}{1}{2}{3}", ((AccessBOCollection)Parent).ChildName, "(ID: ", Node_ID, ")");
                Description = string.Format("{0}{1}", Constant.Description, Name);

                base.Create();

                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Child, true);
            }
            catch (CreateDataException createDataEx)
            {
                // The handler decides whether the exception propagates; if it returns false, the
                // failure is swallowed and Create returns as if it had succeeded.
                if (AppContext.One.ExHandler.Handle(createDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var createDataException = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(createDataException))
                {
                    throw createDataException;
                }
            }
        }

        /// <summary>
        /// The base node data is read only when an NdeSites row with this Node_ID exists; with no
        /// row, the object keeps whatever state it was built with and no error is raised.
        /// </summary>
        public sealed override void Read()
        {
            try
            {
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var linqNdeSite = context.NdeSites.FirstOrDefault(s => s.NDE_SITE_ID == Node_ID);

                    if (linqNdeSite != null)
                    {
                        base.Read();
                    }
                }
            }
            catch (ReadDataException readDataEx)
            {
                if (AppContext.One.ExHandler.Handle(readDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var readDataException = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(readDataException))
                {
                    throw readDataException;
                }
            }
        }

        public override void Update()
        {
            try
            {
                base.Update();
            }
            catch (UpdateDataException updateDataEx)
            {
                if (AppContext.One.ExHandler.Handle(updateDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var updateDataException = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(updateDataException))
                {
                    throw updateDataException;
                }
            }
        }

        /// <summary>
        /// Removes the site's own rows first and then cascades to its children. All of this runs
        /// inside one data context, which stays open until base.Delete has finished.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Deletes the site row and, in the same submit, the site's own node plus any
                    // NdeLock or NdeGateway nodes whose parent is this site.
                    context.NdeSites.DeleteAllOnSubmit(context.NdeSites.Where(s => s.NDE_SITE_ID == Node_ID));
                    context.Nodes.DeleteAllOnSubmit(
                        context.Nodes.Where(
                            s =>
                                    (s.NameSpace_ID == (short)AccessNameSpaces.NdeSite &&
                                     s.Node_ID == Node_ID) ||
                                    ((s.NameSpace_ID == (short)AccessNameSpaces.NdeLock ||
                                     s.NameSpace_ID == (short)AccessNameSpaces.NdeGateway) &&
                                     s.Parent_Node_ID == Node_ID)));
                    context.SubmitChanges();
                    // The query is deferred, so it runs when the foreach starts, after the first
                    // submit has completed. EngageLock and Gateway children are not bulk-deleted;
                    // each is loaded and deleted through its own Delete so that its own cascade
                    // runs.
                    var childNodes = context.Nodes.Where(s =>
                        (s.NameSpace_ID == (short)AccessNameSpaces.EngageLock ||
                            s.NameSpace_ID == (short)AccessNameSpaces.Gateway) &&
                            s.Parent_Node_ID == Node_ID).Select(s => new { s.NameSpace_ID, s.Node_ID });

                    foreach (var node in childNodes)
                    {
                        // Only the two namespaces selected above can appear here, so no default
                        // case is needed.
                        switch (node.NameSpace_ID)
                        {
                            case (short)AccessNameSpaces.EngageLock:
                                var ndeLock = new EngageLock(node.Node_ID);
                                ndeLock.Delete();
                                break;

                            case (short)AccessNameSpaces.Gateway:
                                var gatewayObj = new Gateway((int)node.Node_ID);
                                gatewayObj.Delete();
                                break;
                        }
                    }

                    base.Delete();
                }


            }
            catch (DeleteDataException deleteDataEx)
            {
                if (AppContext.One.ExHandler.Handle(deleteDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var deleteDataException = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw deleteDataException;
                }
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            return new NdeSiteProperties(this);
        }

        /// <summary>
        /// If the deletion form lists related items, the user confirms there and Delete runs only
        /// on OK. With no related items, the base dialog is used instead. On a swallowed error, the
        /// default DeleteDialogResult is returned.
        /// </summary>
        public override DeleteDialogResult DeleteDialog()
        {
            var deleteDialogResult = new DeleteDialogResult();

            try
            {
                using (var form = new ComponentSingleDeletionForm(this))
                {
                    if (form.RelatedItemsView.Rows.Count > 0)
                    {
                        form.ShowDialog();
                        deleteDialogResult = form.DeleteDialogResult;
                        if (deleteDialogResult.Result == DialogResult.OK)
                        {
                            Delete();
                        }
                    }
                    else
                    {
                        deleteDialogResult = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException idDBEx)
            {
                if (AppContext.One.ExHandler.Handle(idDBEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                var deleteDataException = new DeleteDataException("Failed to delete the database records.", ex);
                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw deleteDataException;
                }
            }
            return deleteDialogResult;
        }

        /// <summary>
        /// Builds one NdeSite per NdeSite-namespace node through the id/parent constructor, with a
        /// null parent, so each instance also gets its child collections.
        /// </summary>
        public static List<NdeSite> GetAllNdeSites()
        {
            var allNdeSites = new List<NdeSite>();

            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var systemNdeSites = context.Nodes.Where(s => s.NameSpace_ID == (int)AccessNameSpaces.NdeSite).ToList();
                allNdeSites.AddRange(systemNdeSites.Select(s => new NdeSite((int)s.Node_ID, null)));
            }

            return allNdeSites;
        }

        /// <summary>
        /// Returns the visible NDE site names with no exact, case-sensitive match among the visible
        /// premises site names. For example, NDE {"A","B"} against premises {"B","C"} gives {"A"}.
        /// Duplicate names are kept.
        /// </summary>
        public static string[] GetUniqueNdeSiteNames()
        {
            var uniqueNdeSiteNames = (from s in GetAllNdeSiteNames()
                                      where !GetAllPremisySiteNames().Any(t => t.Equals(s))
                                      select s).ToArray();

            return uniqueNdeSiteNames;
        }

        /// <summary>
        /// This is the mirror of GetUniqueNdeSiteNames. With the same inputs, {"A","B"} against
        /// {"B","C"}, it gives {"C"}.
        /// </summary>
        public static string[] GetUniquePremisysSiteNames()
        {
            var uniquePremisysSiteNames = (from s in GetAllPremisySiteNames()
                                           where !GetAllNdeSiteNames().Any(t => t.Equals(s))
                                           select s).ToArray();

            return uniquePremisysSiteNames;
        }

        private static List<string> GetAllNdeSiteNames()
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList loads every NDE site node into memory first, so the per-node permission
                // check runs as ordinary C# rather than being translated to SQL. Only names of
                // nodes the user holds User permission on are returned.
                var ndeSiteNames = context.Nodes.Where(s => s.NameSpace_ID == NameSpaceIdEnum.NdeSite).ToList().Where(s => GroupSecurity.UserHasObjectPermission((int)s.Node_ID, typeof(NdeSite).ToString(), AccessPermissionType.User)).Select(s => s.Name).ToList();
                return ndeSiteNames;
            }
        }

        private static List<string> GetAllPremisySiteNames()
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // This is the same in-memory permission filter, applied to premises Site nodes and
                // checked against the Site type name.
                var premiysSiteNames =
                    context.Nodes.Where(s => s.NameSpace_ID == (int)AccessNameSpaces.Site).ToList().Where(s => GroupSecurity.UserHasObjectPermission((int)s.Node_ID, typeof(Site).ToString(), AccessPermissionType.User)).Select(s => s.Name).ToList();

                return premiysSiteNames;
            }
        }
    }

}
