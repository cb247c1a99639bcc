/*
 * Loads, saves and removes one global trigger procedure: its GlobalProcedures row and its
 * GlobalProcedureActionGroups rows. The procedure row holds a cross-controller flag, a controller
 * id and an index, and the action-group rows link action groups by prefix value. Each operation
 * opens its own PremisysDataContext from the system connection string and submits before it
 * returns. Read fills the fields, using -1 for a missing controller or index. Update compares
 * those fields with the stored row to build a DownloadChangeResult naming the controllers
 * affected, merges it into the shared _changeResult, then writes the row and replaces every
 * action-group link. Both delete paths record the affected controller and then pass the triggers
 * that used the procedure to GlobalTriggerHelper.UpdateRemoteHostRequired.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Linq;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Premisys;
using System;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// This class represents Global Triggers.
    /// </summary>
    public class TriggerProcedure : AccessBO
    {
        /// <summary>
        /// Key of the GlobalProcedures row; every query in this class filters on it.
        /// </summary>
        private short _procedureId;
        private bool _isCrossController;
        /// <summary>
        /// -1 means no controller: Read and UpdateCrossController map a null SCP_ID to it, and the
        /// change checks skip it.
        /// </summary>
        private short _controllerId = -1;
        /// <summary>
        /// Action groups keyed by prefix value, so they are iterated and saved in ascending prefix
        /// order. The LinkNode and id constructors leave it null when Read finds no row.
        /// </summary>
        private SortedDictionary<short, TriggerActionGroup> _sortedActionGroups;

        public TriggerProcedure(LinkNode linkNode)
            : base(linkNode)
        {
            _procedureId = linkNode.Id;

            Read();
        }

        public TriggerProcedure(short databaseId)
            : base(databaseId)
        {
            _procedureId = databaseId;

            Read();
        }

        /// <summary>
        /// The map is set up here because Read only assigns it once a row is found, so a procedure
        /// that has no row yet still has an empty map.
        /// </summary>
        public TriggerProcedure(short id, TriggerProcedureCollection parent)
            : base(id, parent)
        {
            _procedureId = id;
            _isCrossController = false;

            _sortedActionGroups = new SortedDictionary<short, TriggerActionGroup>();

            ReadCreateIfAbsent();
        }

        /// <summary>
        /// False for this type; GetPropertiesDialog throws instead of returning a WinForm dialog.
        /// </summary>
        public override bool IsWinform
        {
            get
            {
                return false;
            }
        }

        public SortedDictionary<short, TriggerActionGroup> SortedActionGroups
        {
            get
            {
                return _sortedActionGroups;
            }
        }

        public short ProcedureId
        {
            get
            {
                return _procedureId;
            }
        }

        public short ControllerId
        {
            get
            {
                return _controllerId;
            }
            set
            {
                _controllerId = value;
            }
        }

        public bool IsCrossController
        {
            get
            {
                return _isCrossController;
            }
            set
            {
                _isCrossController = value;
            }
        }

        public override int ControlMenuMask
        {
            get
            {
                return 1;
            }
        }

        /// <summary>
        /// Refreshes only the cross-controller flag and the controller id from the stored row,
        /// leaving the index and action groups as they are in memory.
        /// </summary>
        public void UpdateCrossController()
        {
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var query = dataContext.GlobalProcedures
                    .Where(globalProcedure => globalProcedure.GlobalProcedure_ID == _procedureId)
                    .Select(globalProcedure => new
                    {
                        IsCrossController = globalProcedure.IsCrossController,
                        ControllerId = globalProcedure.SCP_ID
                    }).First();

                _isCrossController = query.IsCrossController;
                // A null SCP_ID maps to -1, as in Read;
                // First still throws when no row has this id.
                _controllerId = query.ControllerId ?? -1;
            }
        }

        /// <summary>
        /// Inserts a bare row with only the id and a false cross-controller flag, then names the
        /// object from the parent collection: a child name of "Proc" and id 7 give "Proc(ID: 7)".
        /// The base create and the link to the parent's node in the Global tree run only after the
        /// insert is submitted, and any failure goes to HandleCreateException.
        /// </summary>
        [Localizable(false)]
        public override void Create()
        {
            try
            {
                using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    GlobalProcedure globalProcedure = new GlobalProcedure();

                    globalProcedure.GlobalProcedure_ID = _procedureId;
                    globalProcedure.IsCrossController = false;
                    dataContext.GlobalProcedures
                        .InsertOnSubmit(globalProcedure);
                    dataContext.SubmitChanges();
                }

                string childName = ((TriggerProcedureCollection)Parent).ChildName;
                Name = childName + "(ID: " + _procedureId + ")";
                Description = Constant.Description + childName;

                base.Create();
                AssociateLinkNode(((TriggerProcedureCollection)Parent).Link, TreeType.Global);
            }
            catch (Exception e)
            {
                HandleCreateException(e);
            }
        }

        /// <summary>
        /// Fills the fields from the stored row. When no row has this id, the fields keep their
        /// values and the base read is skipped.
        /// </summary>
        public override void Read()
        {
            try
            {
                bool couldBeRead = false;

                using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var query = dataContext.GlobalProcedures
                        .Where(procedures => procedures.GlobalProcedure_ID == _procedureId);
                    couldBeRead = query.Any();

                    if (couldBeRead)
                    {
                        var procedure = query.First();
                        _procedureId = procedure.GlobalProcedure_ID;
                        _isCrossController = procedure.IsCrossController;
                        _controllerId = procedure.SCP_ID ?? -1;
                        // A null index maps to -1, which Update turns back into null when it
                        // writes.
                        _mercuryIndex = procedure.SCP_Procedure_Index ?? -1;
                        //get the action groups
                        var actionGroupQuery = dataContext.GlobalProcedureActionGroups.Where(procedureActionGroups => procedureActionGroups.GlobalProcedure_ID == _procedureId);
                        _sortedActionGroups = new SortedDictionary<short, TriggerActionGroup>();
                        foreach (var actionGroup in actionGroupQuery)
                        {
                            // Add throws on a repeated prefix value, which sends the read to
                            // HandleReadException.
                            _sortedActionGroups.Add(actionGroup.ActionPrefixValue, new TriggerActionGroup(actionGroup.GlobalActionGroup_ID));
                        }
                    }
                }

                if (couldBeRead)
                {
                    base.Read();
                }
            }
            catch (Exception e)
            {
                HandleReadException(e);
            }
        }

        /// <summary>
        /// Writes the in-memory state back to an existing row and records which controllers the
        /// change touches. With no row, only the base update runs.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var query = dataContext.GlobalProcedures
                        .Where(procedures => procedures.GlobalProcedure_ID == _procedureId);
                    //If the object exists
                    if (query.Any())
                    {
                        var procedure = query.First();
                        //detect changes to the procedure
                        var dbActionGroups = dataContext.GlobalProcedureActionGroups
                            .Where(procedureActionGroups => procedureActionGroups.GlobalProcedure_ID == _procedureId).ToList();
                        // Stays empty unless a branch below finds a change. When both the stored
                        // and the in-memory procedure are cross-controller, nothing is recorded.
                        DownloadChangeResult changeResult = new DownloadChangeResult();
                        //is the cross controller status different
                        if (procedure.IsCrossController != _isCrossController)
                        {
                            // The flag flipped. A procedure leaving a controller reports the
                            // stored SCP_ID (stored false with SCP_ID 4, now cross-controller,
                            // reports 4), and one leaving cross-controller mode reports the new
                            // _controllerId if it has one.
                            changeResult.ChangeType = DownloadChangeType.Procedure;
                            //was SCP
                            if (!procedure.IsCrossController && procedure.SCP_ID != null && procedure.SCP_ID != -1)
                            {
                                changeResult.ControllersAffected.Add((short)procedure.SCP_ID);
                            }
                            //is crossed
                            else if (procedure.IsCrossController && _controllerId != -1)
                            {
                                changeResult.ControllersAffected.Add(_controllerId);
                            }
                        }
                        //same cross controller status
                        else if (!_isCrossController)
                        {
                            // Both sides are single-controller, so a change of controller, index
                            // or action groups counts. A -1 index in memory is compared as null.
                            bool somethingChanged = false;
                            somethingChanged = somethingChanged || procedure.SCP_ID != _controllerId;
                            //Mercury
                            somethingChanged = somethingChanged || procedure.SCP_Procedure_Index != (_mercuryIndex != -1 ? (short?)_mercuryIndex : null);
                            //Iprogramable if the count and values are the same
                            bool sameActionGroups = false;
                            // sameActionGroups ends true when the groups differ: a count mismatch,
                            // a stored prefix missing in memory, or a prefix bound to another
                            // group id. The loop stops at the first difference.
                            if (_sortedActionGroups.Count == dbActionGroups.Count)
                            {
                                foreach (var dbActionGroup in dbActionGroups)
                                {
                                    if (!_sortedActionGroups.ContainsKey(dbActionGroup.ActionPrefixValue))
                                    {
                                        sameActionGroups = true;
                                    }
                                    else
                                    {
                                        var actionGroup = _sortedActionGroups[dbActionGroup.ActionPrefixValue];
                                        sameActionGroups = actionGroup.ActionGroupId != dbActionGroup.GlobalActionGroup_ID;
                                    }
                                    if (sameActionGroups)
                                    {
                                        break;
                                    }
                                }
                            }
                            else
                            {
                                sameActionGroups = true;
                            }
                            somethingChanged = somethingChanged || sameActionGroups;

                            if (somethingChanged)
                            {
                                changeResult.ChangeType = DownloadChangeType.Procedure;

                                // When both an old and a new controller are set and they differ,
                                // both are reported (old 3, new 5 adds 5 then 3). Otherwise
                                // whichever of the two is set is reported.
                                if ((_controllerId != - 1) && procedure.SCP_ID != null && procedure.SCP_ID != -1 && _controllerId != procedure.SCP_ID)
                                {
                                    changeResult.ControllersAffected.Add(_controllerId);
                                    changeResult.ControllersAffected.Add((short)procedure.SCP_ID);
                                }
                                else if (_controllerId != -1)
                                {
                                    changeResult.ControllersAffected.Add(_controllerId);
                                }
                                else if (procedure.SCP_ID != null && procedure.SCP_ID != -1)
                                {
                                    changeResult.ControllersAffected.Add((short)procedure.SCP_ID);
                                }
                            }
                        }

                        //merge the change result with the global result
                        _changeResult.MergeChangeResult(changeResult);

                        //update the procedure
                        procedure.IsCrossController = _isCrossController;
                        // A -1 controller is written to SCP_ID as is, while a -1 index is written
                        // as null. The checks above treat a null or -1 SCP_ID alike.
                        procedure.SCP_ID = _controllerId;
                        procedure.SCP_Procedure_Index = (_mercuryIndex != -1) ? (short?)_mercuryIndex : null;
                        dataContext.SubmitChanges();
                        //update the action groups
                        dataContext.GlobalProcedureActionGroups.DeleteAllOnSubmit(dbActionGroups);
                        // Old links are deleted and submitted before the new ones are inserted, so
                        // a kept prefix is never both deleted and inserted in the same submit.
                        dataContext.SubmitChanges();
                        List<GlobalProcedureActionGroup> actionGroups = new List<GlobalProcedureActionGroup>();
                        // Rebuilds every link from the map in ascending prefix order, even when
                        // nothing changed.
                        foreach (var actionGroup in _sortedActionGroups)
                        {
                            GlobalProcedureActionGroup dbAG = new GlobalProcedureActionGroup();
                            dbAG.GlobalProcedure_ID = _procedureId;
                            dbAG.GlobalActionGroup_ID = actionGroup.Value.ActionGroupId;
                            dbAG.ActionPrefixValue = actionGroup.Key;
                            actionGroups.Add(dbAG);
                        }
                        dataContext.GlobalProcedureActionGroups.InsertAllOnSubmit(actionGroups);
                        dataContext.SubmitChanges();
                        // Triggers are gathered after the action groups are saved, and null
                        // entries are dropped before the helper sees them.
                        var globalTriggers = new List<GlobalTrigger>();
                        foreach (var gt in procedure.GlobalTriggers)
                        {
                            if (gt != null)
                            {
                                globalTriggers.Add(gt);
                            }
                        }
                        GlobalTriggerHelper.UpdateRemoteHostRequired(dataContext, globalTriggers);
                    }
                }

                // Runs whether or not a row was found.
                base.Update();
            }
            catch (Exception e)
            {
                HandleUpdateException(e);
            }
        }

        /// <summary>
        /// Removes this procedure's row and links, judging the affected controller from the
        /// in-memory fields rather than the stored row.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Replaces any change result pending from an earlier Update, so only this
                    // deletion is reported.
                    _changeResult = new DownloadChangeResult();
                    // A cross-controller procedure, or one with no controller, records no affected
                    // controller.
                    if (!_isCrossController && _controllerId != -1)
                    {
                        _changeResult.ChangeType = DownloadChangeType.Procedure;
                        _changeResult.ControllersAffected.Add(_controllerId);

                    }

                    var query = dataContext.GlobalProcedures
                        .Where(procedures => procedures.GlobalProcedure_ID == _procedureId);
                    if (query.Any())
                    {
                        var procedure = query.First();
                        // Triggers are collected before the row is removed, since they are reached
                        // through the procedure.
                        var globalTriggers = new List<GlobalTrigger>();
                        foreach (var gt in procedure.GlobalTriggers)
                        {
                            if (gt != null)
                            {
                                globalTriggers.Add(gt);
                            }
                        }
                        // The procedure rows and their action-group links go out in one submit.
                        dataContext.GlobalProcedures.DeleteAllOnSubmit(query);

                        dataContext.GlobalProcedureActionGroups
                            .DeleteAllOnSubmit(
                            dataContext.GlobalProcedureActionGroups
                            .Where(
                            procedureActionGroups => procedureActionGroups.GlobalProcedure_ID == _procedureId));

                        //Have DataContext submit changes to database
                        dataContext.SubmitChanges();
                        GlobalTriggerHelper.UpdateRemoteHostRequired(dataContext, globalTriggers);
                    }
                }

                // Runs even when no stored row existed.
                base.Delete();
            }
            catch (Exception e)
            {
                HandleDeleteException(e);
            }
        }

        /// <summary>
        /// Always throws; IsWinform is false for this type.
        /// </summary>
        [Localizable(false)]
        public override PropertiesBase GetPropertiesDialog()
        {
            throw new NotImplementedException("Global Trigger Objects Use A WPF Properties Dialog And Not A WinForm Properties Dialog.");
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new Actions.Global.TriggerProcedureActions(this, methods);
        }

        /// <summary>
        /// Shows the deletion form only when it lists related items, and deletes on OK; with none,
        /// the base dialog decides. An IDDataException goes to the handler as is, any other error
        /// is wrapped in a DeleteDataException, and each is rethrown only when the handler returns
        /// true. Otherwise the result assigned so far is returned.
        /// </summary>
        public override DeleteDialogResult DeleteDialog()
        {
            var result = new DeleteDialogResult();

            try
            {
                using (var dialog = new ComponentSingleDeletionForm(this))
                {
                    if (dialog.RelatedItemsView.Rows.Count > 0)
                    {
                        dialog.ShowDialog();
                        result = dialog.DeleteDialogResult;
                        if (result.Result == DialogResult.OK)
                        {
                            Delete();
                        }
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
                {
                    throw;
                }
            }
            catch (Exception e)
            {
                DeleteDataException exception = new DeleteDataException("Failed to delete the database records.", e);
                if (AppContext.One.ExHandler.Handle(exception))
                {
                    throw exception;
                }
            }

            return result;
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            bool permissionGranted = true;

            // Starts true and ANDs in the helper's answer for this node, so it returns that
            // answer.
            permissionGranted &= Security.SecurityPermissionHelper.UserHasComponentPermissionForGlobalTriggerProcedure(_nodeId, permissionType);

            return permissionGranted;
        }

        /// <summary>
        /// Deletes a procedure through its tree node without building an object: the stored row
        /// decides the affected controller, and the tree node and its security are removed too.
        /// With no row, nothing is deleted and the returned result is empty.
        /// </summary>
        internal static DownloadChangeResult Delete(LinkNode linkNode)
        {
            DownloadChangeResult result = new DownloadChangeResult();
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var query = dataContext.GlobalProcedures
                    .Where(procedures => procedures.GlobalProcedure_ID == linkNode.Id);
                if (query.Any())
                {
                    var procedure = query.First();
                    //Populate the download status
                    if (!procedure.IsCrossController && procedure.SCP_ID != null && procedure.SCP_ID != -1)
                    {
                        // Only a single-controller row with an SCP_ID other than null or -1 marks
                        // a controller.
                        result.ChangeType = DownloadChangeType.Procedure;
                        result.ControllersAffected.Add((short)procedure.SCP_ID);
                    }

                    var globalTriggers = new List<GlobalTrigger>();
                    foreach (var gt in procedure.GlobalTriggers)
                    {
                        if (gt != null)
                        {
                            globalTriggers.Add(gt);
                        }
                    }

                    dataContext.GlobalProcedures.DeleteAllOnSubmit(query);

                    dataContext.GlobalProcedureActionGroups
                    .DeleteAllOnSubmit(
                    dataContext.GlobalProcedureActionGroups
                    .Where(
                    procedureActionGroups => procedureActionGroups.GlobalProcedure_ID == linkNode.Id));
                    //Have DataContext submit changes to database
                    dataContext.SubmitChanges();
                    //delete the node
                    dataContext.ID_NodeDelete(linkNode.UiId, linkNode.Id, AppContext.One.Settings.Username);
                    linkNode.DeleteSecurity();

                    // Runs after the rows and node are gone, using the triggers gathered before
                    // the delete.
                    GlobalTriggerHelper.UpdateRemoteHostRequired(dataContext, globalTriggers);
                }
            }

            return result;
        }
    }
}
