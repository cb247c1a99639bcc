/*
 * Stores a group of point IDs in two tables: one GlobalGroups row keyed by Id and NameSpaceID, and
 * one GlobalGroupPoints row per member with the same key. GlobalGroup does the create, read,
 * update and delete work. ElevatorGroup fills in the elevator namespace lookup, its dialogs, the
 * deleted-point check and the permission check. Create sets isEditMode to false, so the next
 * properties dialog opens in creation mode; GetPropertiesDialog then sets it back to true.
 * DataChanged combines the base change state with the deleted-point check, so removing a member
 * point marks the group as modified.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Lorribex.CacheManager;
using TelmeVan.Premisys;
using DownloadStatus = TelmeVan.Access.Common.DownloadStatus;

namespace TelmeVan.AccessUI.Objects.Global
{
    public class ElevatorGroup : GlobalGroup
    {
        public ElevatorGroup(LinkNode linkNode) : base(linkNode)
        {
        }

        public ElevatorGroup(short databaseId, object parent) : base(databaseId, parent)
        {
        }

        public ElevatorGroup(short databaseId, short pointNamespaceId, object parent, List<short> points) : base(databaseId, parent, points)
        {
        }

        protected override short GetPointNamespaceId(PremisysDataContext context)
        {
            // First() throws if no NameSpaces row has a UI_ID equal to the full type name of
            // Elevator, so that row must exist before a group is created.
            var pointNamespaceId = context.NameSpaces.Where((namespaces => namespaces.UI_ID == typeof(Elevator).ToString())).Select(namespaces => namespaces.NameSpace_ID).First();
            return pointNamespaceId;
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog receives the current flag, which is false only right after Create, and
            // every later dialog opens in edit mode.
            var dialog = new TelmeVan.AccessUI.PropertiesDialogs.Global.ElevatorGroupProperties(this, isEditMode);
            isEditMode = true;

            return dialog;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new TelmeVan.AccessUI.Actions.Global.ElevatorGroupActions(this, methods);
        }

        public override int WerePointsDeleted()
        {
            // An empty AllPoints returns NotModified. Otherwise the result is the state of the
            // last point checked. For example, with AllPoints {3, 7} where 3 is Deleted, the loop
            // returns Deleted and never checks 7.
            var dataChgState = (int) DataChangeState.NotModified;
            foreach (var point in AllPoints)
            {
                dataChgState = base.WasDataChanged(typeof(Elevator).ToString(), point);
                if (dataChgState == (int) DataChangeState.Deleted)
                    break;
            }
            return dataChgState;
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            // Starting from true and ANDing once makes the result equal to the helper's answer.
            var permitted = true;
            permitted &= Security.SecurityPermissionHelper.UserHasComponentPermissionForElevatorGroup(_nodeId, permissionType);
            
            return permitted;
        }
    }

    public abstract class GlobalGroup : AccessBO
    {
        protected bool isEditMode = true;

        public GlobalGroup(LinkNode linknode) : base(linknode)
        {
            // Id must be set before Read, because Read's queries filter on Id.
            Id = linknode.Id;
            Read();
        }

        public GlobalGroup(int databaseId, object parent) : base(databaseId, parent)
        {
            // The int ID is cast to short before ReadCreateIfAbsent runs.
            this.Id = (short) databaseId;
            base.ReadCreateIfAbsent();
        }

        public GlobalGroup(short databaseId, object parent, List<short> points) : base(databaseId, parent)
        {
            // This calls AccessBO's Read directly and skips the override, so no point rows are
            // loaded. Points comes from the caller and AllPoints starts empty.
            base.Read();
            this.Id = databaseId;
            this.Points = points;
            this.AllPoints = new List<short>();
        }

        /// <summary>
        /// Calls base class's Update().  Needed by subclasses since their Update method shadows the base class.
        /// </summary>
        public void CallBaseUpdate()
        {
            // Runs only AccessBO's Update, so the GlobalGroupPoints rows are not rewritten.
            base.Update();
        }

        /// <summary>
        /// The database ID of this Global Group (G_ groups table).
        /// </summary>
        public short Id { get; set; }

        /// <summary>
        /// Local or replicated NameSpace of this Global Group.
        /// </summary>
        public short PointNamespaceId { get; set; }

        /// <summary>
        /// The point IDs that this Global Group contains.
        /// </summary>
        public List<short> Points { get; set; }

        /// <summary>
        /// All point IDs that should be seen by the Global Group.
        /// </summary>
        public List<short> AllPoints { get; set; }

        /// <summary>
        /// Localized version of the data type.  Presently only used by two tooltips that have to live
        /// in this code because they cannot be accessed via another object.
        /// </summary>
        public string IconToolTip { get; set; }

        public override int ControlMenuMask
        {
            get { return 1; }
        }

        public override int DataChanged
        {
            get
            {
                // Only an otherwise unmodified group is checked for deleted points, and a deleted
                // point is reported as Modified, not as Deleted.
                var dataChgState = base.DataChanged;
                if (dataChgState == (int) DataChangeState.NotModified)
                {
                    var pointsState = WerePointsDeleted();
                    if (pointsState == (int) DataChangeState.Deleted)
                        dataChgState = (int) DataChangeState.Modified;
                }
                return dataChgState;
            }
        }

        [System.ComponentModel.Localizable(false)]
        public override void Create()
        {
            try
            {
                // Parent must be an AccessBOCollection; a failed cast lands in the general catch
                // and is wrapped. With ChildName "Elevator Group" and Id 5, Name becomes "Elevator
                // Group(ID: 5)".
                string name = ((AccessBOCollection)this.Parent).ChildName;
                Name = string.Format("{0}{1}{2}{3}", name, "(ID: ", this.Id, ")");
                Description = string.Format("{0}{1}", Constant.Description, name);
                
                // The base record and the tree link are created before the GlobalGroups row is
                // inserted, and that row takes its NameSpace_ID from base.NameSpaceID.
                base.Create();
                base.AssociateLinkNode(((AccessBOCollection)this.Parent).Link, TreeType.Global, false);

                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var globalGroup = new TelmeVan.Premisys.GlobalGroup();
                    globalGroup.GlobalGroup_ID = Id;
                    // Convert.ToInt16 throws if the namespace ID does not fit in a short. The
                    // catch below wraps that in a CreateDataException.
                    globalGroup.NameSpace_ID = Convert.ToInt16(base.NameSpaceID);
                    globalGroup.PointNameSpace_ID = GetPointNamespaceId(context);
                    context.GlobalGroups.InsertOnSubmit(globalGroup);
                    context.SubmitChanges();
                }
                
                // A new group starts with no members. Clearing isEditMode makes the next
                // properties dialog open in creation mode.
                Points = new List<short>();
                AllPoints = new List<short>();
                isEditMode = false;
            }
            catch (CreateDataException e)
            {
                // When the handler returns false, the exception is swallowed and Create returns
                // normally. Callers cannot assume the rows were written.
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                // Any other failure is wrapped with the concrete type's name before it goes to the
                // handler.
                var createException = new CreateDataException(e, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoCreate, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(createException))
                    throw createException;
            }
        }

        
        protected abstract short GetPointNamespaceId(PremisysDataContext context);

        public abstract override PropertiesBase GetPropertiesDialog();

        public abstract int WerePointsDeleted();

        public override void Read()
        {
            try
            {
                base.Read();
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var qGlobalGroup =
                        context.GlobalGroups.Where(
                            (globalGroups => globalGroups.GlobalGroup_ID == Id && globalGroups.NameSpace_ID == this.NameSpaceID));
                    // Points is loaded only when exactly one matching group row exists. Otherwise
                    // it keeps its previous value, which can be null for an instance built from a
                    // link node.
                    if (qGlobalGroup.Count() == 1)
                    {
                        var pointIdList =
                            context.GlobalGroupPoints.Where(
                                (globalGroupPoints =>
                                    globalGroupPoints.GlobalGroup_ID == Id && globalGroupPoints.NameSpace_ID == this.NameSpaceID)).Select(globalGroupPoints => globalGroupPoints.GlobalGroupPoint_ID);
                        Points = pointIdList.ToList();
                    }
                    // AllPoints is reset to empty on every read, so WerePointsDeleted has nothing
                    // to check until it is filled again.
                    AllPoints = new List<short>();
                }
            }
            catch (ReadDataException e)
            {
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                var exception = new ReadDataException(e, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoRead, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(exception))
                    throw exception;
            }
        }

        public override void Update()
        {
            try
            {
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The existing member rows are deleted and the new ones inserted in a single
                    // SubmitChanges, so membership is replaced as a whole. An empty Points list
                    // removes every row, and a null one throws before anything is submitted.
                    context.GlobalGroupPoints.DeleteAllOnSubmit(context.GlobalGroupPoints.Where(
                        globalGroupPoints => globalGroupPoints.GlobalGroup_ID == Id && globalGroupPoints.NameSpace_ID == this.NameSpaceID));

                    foreach (var id in Points)
                    {
                        var globalGroupPoints = new TelmeVan.Premisys.GlobalGroupPoints();
                        globalGroupPoints.GlobalGroup_ID = Id;
                        globalGroupPoints.NameSpace_ID = Convert.ToInt16(base.NameSpaceID);
                        globalGroupPoints.GlobalGroupPoint_ID = id;

                        context.GlobalGroupPoints.InsertOnSubmit(globalGroupPoints);
                    }

                    context.SubmitChanges();
                }

                // The base update runs only after the point rows are committed. If it fails, the
                // new membership stays saved.
                base.Update();
            }
            catch (IDDataException e)
            {
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                var exception = new UpdateDataException(e, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(exception))
                    throw exception;
            }
        }

        /// <summary>
        /// This is an override called by Delete() in AccessBo.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Member rows are queued before the group row, and both deletions are
                    // submitted together. The base record is removed only after that succeeds.
                    context.GlobalGroupPoints.DeleteAllOnSubmit(context.GlobalGroupPoints.Where(
                        globalGroupPoints => globalGroupPoints.GlobalGroup_ID == Id && globalGroupPoints.NameSpace_ID == this.NameSpaceID));
                    context.GlobalGroups.DeleteAllOnSubmit(context.GlobalGroups.Where(
                        globalGroup => globalGroup.GlobalGroup_ID == Id && globalGroup.NameSpace_ID == this.NameSpaceID));
                    context.SubmitChanges();
                }

                base.Delete();
            }
            catch (DeleteDataException e)
            {
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                var exception = new DeleteDataException(e, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoDelete, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(exception))
                    throw exception;
            }
        }

        public override DeleteDialogResult DeleteDialog()
        {
            var result = new DeleteDialogResult();
            try
            {
                using (var dlgComponentInUse = new ComponentSingleDeletionForm(this))
                {
                    // If the group has related items, the in-use form is shown and the group is
                    // deleted only when the user confirms with OK. With no related items, the base
                    // confirmation handles it.
                    if (dlgComponentInUse.RelatedItemsView.Rows.Count > 0)
                    {
                        dlgComponentInUse.ShowDialog();
                        result = dlgComponentInUse.DeleteDialogResult;
                        if (result.Result == DialogResult.OK)
                            this.Delete();
                    }
                    else
                    {
                        result = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException e)
            {
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                // Unexpected errors are reported with a fixed message instead of the per-type
                // constant used by Delete.
                var exception = new DeleteDataException("Failed to delete the database records.", e);
                if (AppContext.One.ExHandler.Handle(exception))
                    throw exception;
            }
            return result;
        }

        /// <summary>
        /// Deletes a group from its link node without loading an instance. The point and group rows
        /// go first, then the ID_NodeDelete procedure runs with the current username, then the
        /// node's security entries are removed. This method has no catch, so any failure reaches
        /// the caller. On success it returns a default result.
        /// </summary>
        internal static Access.Common.DownloadStatus.DownloadChangeResult Delete(LinkNode linkNode)
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                context.GlobalGroupPoints.DeleteAllOnSubmit(context.GlobalGroupPoints.Where(
                    globalGroupPoints => globalGroupPoints.GlobalGroup_ID == linkNode.Id && globalGroupPoints.NameSpace_ID == linkNode.NamespaceId));
                context.GlobalGroups.DeleteAllOnSubmit(context.GlobalGroups.Where(
                    globalGroup => globalGroup.GlobalGroup_ID == linkNode.Id && globalGroup.NameSpace_ID == linkNode.NamespaceId));
                context.SubmitChanges();

                context.ID_NodeDelete(linkNode.UiId, linkNode.Id, AppContext.One.Settings.Username);

                linkNode.DeleteSecurity();
            }

            return new Access.Common.DownloadStatus.DownloadChangeResult();
        }
    }
}
