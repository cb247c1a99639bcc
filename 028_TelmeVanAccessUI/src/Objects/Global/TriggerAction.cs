/*
 * Loads, saves and deletes one global trigger action together with its list of controller
 * selections, and works out which controllers need a download after each change. Every database
 * method opens its own data context on the system database and first looks the action up by
 * _actionId. Update and both Delete methods fill a DownloadChangeResult with a TimeMode change and
 * affected controller ids when the action runs on a single controller. After any change they
 * renumber or update the action groups the action belongs to. Failures go to the application
 * exception handler, and an exception is rethrown only when the handler returns true.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data.Linq;
using System.Linq;

using TelmeVan;
using TelmeVan.AccessUI.Security;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Access.Events;
using TelmeVan.Access.Local;
using TelmeVan.Access.Local.Commands;
using TelmeVan.AccessUI;
using TelmeVan.AccessUI.Dialogs;
using TelmeVan.AccessUI.Login;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.WcfClient;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects.Global
{
    // This Class Represents The Database Properties Of A Global Action

    public class TriggerAction : AccessBO
    {
        /// <summary>
        /// Action type compared in IsHostCommunicationRequired and IsActionCrossController when
        /// controller selection is null. Any other type with a controller id of -1 counts as cross
        /// controller, while this type never does.
        /// </summary>
        private const short SingleControllerActionType = 127;

        /// <summary>
        /// -1 means no controller. Update, both Delete methods and CreateSCPTimeZoneEntries check
        /// for it before adding a controller id to a change result or passing one to the database.
        /// </summary>
        private short _controllerId = -1;
        private short _actionType;
        /// <summary>
        /// Key of the GlobalAction row. Read, Update and Delete all look the row up by this value,
        /// so it must be set before any of them runs.
        /// </summary>
        private short _actionId = -1;
        private short _sourceNamespaceId = -1;
        /// <summary>
        /// Read stores -1 for any argument that is null in the database. Update compares all eight
        /// arguments with the stored row to decide whether a per-controller action changed.
        /// </summary>
        private int _argument1;
        private int _argument2;
        private int _argument3;
        private int _argument4;
        private int _argument5;
        private int _argument6;
        private int _argument7;
        private int _argument8;
        private string _actionTypeDescription;
        private string _stringArgument = String.Empty;
        /// <summary>
        /// Three states: null when the row has no selection mode, true for automatic and false for
        /// manual. The null case falls back to the _controllerId and _actionType rules in
        /// IsHostCommunicationRequired.
        /// </summary>
        private Nullable<bool> _isControllerSelectionAutomatic;
        /// <summary>
        /// Controller ids from GlobalActionControllers. Read clears the list and refills it, and
        /// Update may remove entries before writing it back, so callers see the filtered list after
        /// Update returns.
        /// </summary>
        private System.Collections.ObjectModel.Collection<short> _controllers = new System.Collections.ObjectModel.Collection<short>();

        //---

        public TriggerAction(LinkNode linkNode)
            : base(linkNode)
        {
            // The link node id is the GlobalAction key, so Read can fill every field from the
            // database straight away.
            _actionId = linkNode.Id;

            Read();
        }

        //---

        public TriggerAction(short databaseId)
            : base(databaseId, null)
        {
            // The action is read right away. If no row matches the id, the fields keep their
            // default values.
            _actionId = databaseId;

            Read();
        }

        public TriggerAction(short databaseId, int mercuryIndex, object parent)
            : base(databaseId, parent)
        {
            _actionId = databaseId;

            // Unlike the other constructors, this one reads through the base ReadCreateIfAbsent,
            // which may create the record when none is found.
            ReadCreateIfAbsent();
        }

        public TriggerAction(short databaseId, short scpId, short actionType, string actionTypeDescription,
                             short namespaceId, int argument1, int argument2, int argument3, int argument4,
                             int argument5, int argument6, int argument7, int argument8, string stringArgument,
                             object parent)
            : base(databaseId, parent)
        {
            // Builds the object from values the caller has already loaded. The two selection
            // fields are never set here, so _isControllerSelectionAutomatic stays null and
            // _controllers stays empty.
            _actionId = databaseId;
            _controllerId = scpId;
            _actionType = actionType;
            _sourceNamespaceId = namespaceId;
            _actionTypeDescription = actionTypeDescription;
            _argument1 = argument1;
            _argument2 = argument2;
            _argument3 = argument3;
            _argument4 = argument4;
            _argument5 = argument5;
            _argument6 = argument6;
            _argument7 = argument7;
            _argument8 = argument8;
            _stringArgument = stringArgument;

            // Only the base read runs here, so this class's fields keep the values passed in and
            // are not reloaded from GlobalActions.
            base.Read();
        }

        //---

        public override bool IsWinform
        {
            // Returning false tells callers to use a WPF properties dialog. GetPropertiesDialog
            // throws for this type.
            get { return false; }
        }

        #region Public Properties

        public short ControllerId
        {
            get { return _controllerId; }
            set { _controllerId = value; }
        }

        public short ActionId
        {
            get { return _actionId; }
            set { _actionId = value; }
        }

        public short ActionType
        {
            get { return _actionType; }
            set { _actionType = value; }
        }

        public string ActionTypeDescription
        {
            get { return _actionTypeDescription; }
        }

        public short SourceNamespaceId
        {
            get { return _sourceNamespaceId; }
            set { _sourceNamespaceId = value; }
        }

        public int Argument1
        {
            get { return _argument1; }
            set { _argument1 = value; }
        }

        public int Argument2
        {
            get { return _argument2; }
            set { _argument2 = value; }
        }

        public int Argument3
        {
            get { return _argument3; }
            set { _argument3 = value; }
        }

        public int Argument4
        {
            get { return _argument4; }
            set { _argument4 = value; }
        }

        public int Argument5
        {
            get { return _argument5; }
            set { _argument5 = value; }
        }

        public int Argument6
        {
            get { return _argument6; }
            set { _argument6 = value; }
        }

        public int Argument7
        {
            get { return _argument7; }
            set { _argument7 = value; }
        }

        public int Argument8
        {
            get { return _argument8; }
            set { _argument8 = value; }
        }

        public string StringArgument
        {
            get { return _stringArgument; }
            set { _stringArgument = value; }
        }

        /// <summary>
        /// Update uses HasValue to decide whether old controller rows are cleared from SCPTimeZone,
        /// and the value to decide whether selections are filtered.
        /// </summary>
        public Nullable<bool> IsControllerSelectionAutomatic
        {
            get { return _isControllerSelectionAutomatic; }
            set { _isControllerSelectionAutomatic = value; }
        }

        public System.Collections.ObjectModel.Collection<short> Controllers
        {
            get { return _controllers; }
            // Replaces the whole list. Read then clears and refills whichever list is assigned
            // here.
            set { _controllers = value; }
        }

        /// <summary>
        /// Indicates whether the action is a cross controller action. Cross controller actions must
        /// reside on the host as opposed to controller-specific actions which have to exist in the
        /// database of their respective controller.
        /// </summary>
        public bool IsHostCommunicationRequired
        {
            get
            {
                // Example: a null selection mode, a type other than SingleControllerActionType and
                // _controllerId 5 gives false. The same values with _controllerId -1 give true. A
                // manual selection of 2 controllers gives true.
                bool result = true;
                if ((_isControllerSelectionAutomatic.HasValue) && (_isControllerSelectionAutomatic.Value)) // automatic selection?
                {
                    result = true;
                }
                else if ((_isControllerSelectionAutomatic.HasValue) && (!_isControllerSelectionAutomatic.Value)) // manual selection
                {
                    // A manual selection of 0 or 1 controller counts as a single-controller
                    // action, so no host communication is needed.
                    if (_controllers.Count > 1) // more than one controller?
                    {
                        result = true;
                    }
                    else
                    {
                        result = false;
                    }
                }
                // Global triggers version below 4.0.0.0 don't have controller auto/multi-selection support
                else if (_actionType != SingleControllerActionType) // this action type can be associated with a single controller
                {
                    // -1 means no single controller is named, so the action has to be handled on
                    // the host.
                    if (_controllerId == -1)
                    {
                        result = true;
                    }
                    else
                    {
                        result = false;
                    }
                }
                else // only one controller is selected, it gets downloaded as part of zone actions to the single controller
                {
                    // Reached only when the selection mode is null and the type equals
                    // SingleControllerActionType, whatever _controllerId holds.
                    result = false;
                }

                return result;
            }
        }

        #endregion

        [Localizable(false)]
        private void CreateSCPTimeZoneEntries(short timeZoneId)
        {
            try
            {
                // Calls ID_SCPTimeZoneCreate once per selected controller, all on one context.
                // With an empty _controllers list, nothing is created.
                using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    foreach (short controllerId in _controllers)
                    {
                        // The stored procedure gets null in place of -1, for both the controller
                        // id and the time zone id.
                        pdc.ID_SCPTimeZoneCreate(controllerId != -1 ? controllerId : (short?)null, // remember: -1 indicates all controllers from legacy dbs
                                                 timeZoneId != -1 ? timeZoneId : (short?)null);
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are traced and handed to the handler but never rethrown, so Update
                // carries on after a failed time zone entry.
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        #region AccessBO Overrides

        /// <summary>
        /// Creates A New Database Entry In The GlobalAction Database
        /// </summary>
        [Localizable(false)]
        public override void Create()
        {
            try
            {
                using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Create overwrites _actionType here, so every new record is stored as
                    // InvokePopupResource whatever type was set before.
                    _actionType = (short)ActionTypes.InvokePopupResource;

                    // Every field is copied as it stands, so fields that were never set are stored
                    // with their defaults, such as -1 for the ids.
                    GlobalAction action = new GlobalAction();
                    action.GlobalAction_ID = _actionId;
                    action.SCP_ID = _controllerId;
                    action.SCPActionType_ID = _actionType;
                    action.Namespace_ID = _sourceNamespaceId;
                    action.Argument1 = _argument1;
                    action.Argument2 = _argument2;
                    action.Argument3 = _argument3;
                    action.Argument4 = _argument4;
                    action.Argument5 = _argument5;
                    action.Argument6 = _argument6;
                    action.Argument7 = _argument7;
                    action.Argument8 = _argument8;
                    action.StringArgument = _stringArgument;
                    action.IsControllerSelectionAutomatic = _isControllerSelectionAutomatic;

                    // The insert runs inside the using block, so the row exists before the base
                    // Create and the link association below run.
                    pdc.GlobalActions.InsertOnSubmit(action);
                    pdc.SubmitChanges();
                }

                // Parent has to be an AccessBOCollection, otherwise the cast yields null and the
                // ChildName access throws, which the general catch wraps. Example: a ChildName of
                // Actions and an id of 7 give the name Actions(ID: 7).
                string parentName = (Parent as AccessBOCollection).ChildName;
                Name = String.Format("{0}{1}{2}{3}", new object[] { parentName, "(ID: ", _actionId, ")" });
                Description = String.Format("{0}{1}", Constant.Description, parentName);

                base.Create();
                // The new node is linked under the parent collection's Link in the Links tree.
                AssociateLinkNode((Parent as AccessBOCollection).Link, TreeType.Links, false);
            }
            catch (IDDataException idde) // IMPORTANT: Don't wrap an IDDataException
            {
                // The IDDataException is rethrown as it is, so the handler's choice is not wrapped
                // again in a CreateDataException.
                if (AppContext.One.ExHandler.Handle(idde))
                {
                    throw; // People choosing Retry or Ignore should not receive the ExceptionFailAccessBoCreate on subsequent retries
                }
            }
            catch (Exception ex)
            {
                // Any other failure is wrapped with the failing type's name and raised only when
                // the handler returns true.
                CreateDataException cde = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, new object[] { GetType().Name });
                if (AppContext.One.ExHandler.Handle(cde))
                {
                    throw cde;
                }
            }
        }

        /// <summary>
        /// Reads An Existing GlobalAction From The Database
        /// </summary>
        public override void Read()
        {
            try
            {
                using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The inner join on SCPActionTypes means a GlobalAction with no matching
                    // action type yields no row. In that case the fields are left as they were.
                    var actionTransform = from actions in pdc.GlobalActions
                                          join actionTypes in pdc.SCPActionTypes on actions.SCPActionType_ID equals actionTypes.SCPActionType_ID
                                          where actions.GlobalAction_ID == _actionId
                                          select new
                                          {
                                              actions.GlobalAction_ID,
                                              actions.Namespace_ID,
                                              actions.SCPActionType_ID,
                                              actions.SCP_ID,
                                              actions.Argument1,
                                              actions.Argument2,
                                              actions.Argument3,
                                              actions.Argument4,
                                              actions.Argument5,
                                              actions.Argument6,
                                              actions.Argument7,
                                              actions.Argument8,
                                              actions.StringArgument,
                                              actions.IsControllerSelectionAutomatic,
                                              actionTypes.TypeDescription
                                          };
                    // SingleOrDefault throws if more than one row matches the id. The general
                    // catch then wraps that in a ReadDataException.
                    var action = actionTransform.SingleOrDefault();

                    // When nothing is found, base.Read is skipped as well, and the object keeps
                    // its constructor values.
                    if (action != null)
                    {
                        _actionId = action.GlobalAction_ID;
                        // Null database values become -1, matching the "not set" value used for
                        // the fields.
                        _actionType = action.SCPActionType_ID.GetValueOrDefault((short)-1);
                        _actionTypeDescription = action.TypeDescription;
                        _sourceNamespaceId = action.Namespace_ID.GetValueOrDefault((short)-1);
                        _stringArgument = action.StringArgument;
                        _argument1 = action.Argument1.GetValueOrDefault(-1);
                        _argument2 = action.Argument2.GetValueOrDefault(-1);
                        _argument3 = action.Argument3.GetValueOrDefault(-1);
                        _argument4 = action.Argument4.GetValueOrDefault(-1);
                        _argument5 = action.Argument5.GetValueOrDefault(-1);
                        _argument6 = action.Argument6.GetValueOrDefault(-1);
                        _argument7 = action.Argument7.GetValueOrDefault(-1);
                        _argument8 = action.Argument8.GetValueOrDefault(-1);
                        // SCP_ID is copied without a null fallback, unlike the nullable columns
                        // above.
                        _controllerId = action.SCP_ID;
                        _isControllerSelectionAutomatic = action.IsControllerSelectionAutomatic;

                        var controllerIdTransform = from globalActionControllers in pdc.GlobalActionControllers
                                                    where globalActionControllers.GlobalAction_ID == _actionId
                                                    select globalActionControllers.Controller_ID;
                        // The list is cleared before it is refilled, so repeated reads do not pile
                        // up duplicate controller ids.
                        _controllers.Clear();
                        foreach (short controllerId in controllerIdTransform)
                        {
                            _controllers.Add(controllerId);
                        }
                        
                        // The base read runs only after every field of this class is filled.
                        base.Read();
                    }
                }
            }
            catch (ReadDataException) // IMPORTANT: Don't wrap the first exception,
            {                         // otherwise the user receives multiple warnings.
                // An existing ReadDataException is not wrapped again. Instead an
                // OperationAbortException goes to the handler, and the original exception is
                // rethrown if the handler returns true.
                if (AppContext.One.ExHandler.Handle(new OperationAbortException()))
                {
                    throw; // People choosing Retry or Ignore should not receive the ExceptionFailAccessBoRead on subsequent retries
                }
            }
            catch (Exception ex)
            {
                // Any other error is wrapped once with this type's name.
                ReadDataException rde = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, new object[] { GetType().Name });
                if (AppContext.One.ExHandler.Handle(rde))
                {
                    throw rde;
                }
            }
        }

        /// <summary>
        /// Updates An Existing Trigger Action In The SystemDB
        /// </summary>
        public override void Update()
        {
            try
            {
                using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The description is refreshed from _actionType before the save, so
                    // ActionTypeDescription matches the type that is about to be stored. It
                    // becomes null if the type has no entry.
                    string actionTypeDescriptionTransform = (from scpActionType in pdc.SCPActionTypes
                                                             where scpActionType.SCPActionType_ID == _actionType
                                                             select scpActionType.TypeDescription).FirstOrDefault();
                    // Assigned even when no GlobalAction row exists, in which case nothing else
                    // below runs.
                    _actionTypeDescription = actionTypeDescriptionTransform;

                    var action = (from actions in pdc.GlobalActions
                                  where actions.GlobalAction_ID == _actionId
                                  select actions).SingleOrDefault();

                    // With no row, _changeResult keeps its earlier value and only base.Update
                    // runs.
                    if (action != null)
                    {
                        // Setup Change Result To Be Returned On Server SubmitChanges Update Call
                        _changeResult = new DownloadChangeResult();

                        // Now we determine if a time mode triggers delta download is required as a result of the update
                        bool originalActionCrossController = IsActionCrossController(action);
                        // The cross-controller test on the stored row reads its controller rows,
                        // so it must run before those rows are deleted and before the new fields
                        // are copied onto the row.
                        if (originalActionCrossController != IsHostCommunicationRequired)
                        {
                            _changeResult.ChangeType = DownloadChangeType.TimeMode;
                            // The action moves between host and controller. Only the side that is
                            // per-controller has a controller to download: the old SCP_ID when it
                            // was per-controller before, or the new _controllerId when it is
                            // per-controller now.
                            if (!originalActionCrossController && (action.SCP_ID != -1))
                            {
                                _changeResult.ControllersAffected.Add(action.SCP_ID);
                            }
                            else if (originalActionCrossController && (_controllerId != -1))
                            {
                                // Example: the row had manual selection with 2 controllers, which
                                // is cross controller, and now has 1 controller with _controllerId
                                // 5. Controller 5 gets the TimeMode download.
                                _changeResult.ControllersAffected.Add(_controllerId);
                            }
                        }
                        else if (!originalActionCrossController) // only worry about per-controller actions
                        {
                            // Runs only when the action was per-controller and still is, so
                            // cross-controller edits made here give no download.
                            bool changed = false;
                            changed |= (action.GlobalAction_ID != _actionId);
                            changed |= (action.SCP_ID != _controllerId);
                            changed |= (action.SCPActionType_ID != _actionType);
                            changed |= (action.Namespace_ID != _sourceNamespaceId);
                            changed |= (action.Argument1 != _argument1);
                            changed |= (action.Argument2 != _argument2);
                            changed |= (action.Argument3 != _argument3);
                            changed |= (action.Argument4 != _argument4);
                            changed |= (action.Argument5 != _argument5);
                            changed |= (action.Argument6 != _argument6);
                            changed |= (action.Argument7 != _argument7);
                            changed |= (action.Argument8 != _argument8);
                            changed |= (action.StringArgument != _stringArgument);
                            // Comparing a nullable column with an int is false only when both hold
                            // the same value. A null column therefore counts as changed against
                            // any stored field.
                            changed |= (action.IsControllerSelectionAutomatic != _isControllerSelectionAutomatic);

                            if (changed)
                            {
                                _changeResult.ChangeType = DownloadChangeType.TimeMode;
                                // Example: a move from controller 3 to controller 8 marks both 3
                                // and 8. An edit that keeps controller 8 marks only 8, and a
                                // _controllerId of -1 marks none.
                                if ((_controllerId != -1) && (action.SCP_ID != -1) && (_controllerId != action.SCP_ID))
                                {
                                    _changeResult.ControllersAffected.Add(_controllerId);
                                    _changeResult.ControllersAffected.Add(action.SCP_ID);
                                }
                                else if (_controllerId != -1)
                                {
                                    _changeResult.ControllersAffected.Add(_controllerId);
                                }
                            }
                        }

                        // some controller ids might need to be deleted of scptimezone
                        List<short> deleteControllerIds = new List<short>();
                        // Old controller ids are captured now, because the controller rows are
                        // mass-deleted before their SCPTimeZone entries are removed.
                        if (_isControllerSelectionAutomatic.HasValue)
                        {
                            foreach (GlobalActionController actionController in action.GlobalActionControllers)
                            {
                                deleteControllerIds.Add(actionController.Controller_ID);
                            }
                        }

                        // Copies every field onto the tracked row. The change is written by the
                        // SubmitChanges call that follows the controller delete.
                        action.GlobalAction_ID = _actionId;
                        action.SCP_ID = _controllerId;
                        action.SCPActionType_ID = _actionType;
                        action.Namespace_ID = _sourceNamespaceId;
                        action.Argument1 = _argument1;
                        action.Argument2 = _argument2;
                        action.Argument3 = _argument3;
                        action.Argument4 = _argument4;
                        action.Argument5 = _argument5;
                        action.Argument6 = _argument6;
                        action.Argument7 = _argument7;
                        action.Argument8 = _argument8;
                        action.StringArgument = _stringArgument;
                        action.IsControllerSelectionAutomatic = _isControllerSelectionAutomatic;

                        // Mass Delete Controller Selections
                        pdc.GlobalActionControllers.DeleteAllOnSubmit(
                            from globalActionControllers in pdc.GlobalActionControllers
                            where globalActionControllers.GlobalAction_ID == _actionId
                            select globalActionControllers);
                        // One submit saves the row changes and removes all old controller
                        // selections. The re-insert below then starts from an empty set.
                        pdc.SubmitChanges();

                        // The cast accepts any short, so a value that is not a defined ActionTypes
                        // member simply matches none of the branches below.
                        ActionTypes type = (ActionTypes)_actionType;

                        // Delete ignored old controller ids from scptimezone in that treeview mode supard by globaltrigger
                        if (_isControllerSelectionAutomatic.HasValue)
                        {
                            foreach (short controllerId in deleteControllerIds)
                            {
                                // Clears SCPTimeZone entries for every controller that was
                                // selected before, on the same context.
                                SCPTimeZone.Delete(pdc, controllerId);
                            }

                            if (_isControllerSelectionAutomatic.Value)
                            {
                                List<short> allControllers = new List<short>();
                                // Automatic selection keeps only the controllers that already
                                // refer to Argument2. For output patterns that means SCPTimeZones
                                // with that TimeZone_ID. For GrantAccess and UnlockDoor it means
                                // SCPAccessAreas with that AccessArea_ID.
                                if (type == ActionTypes.SetOutputPattern)
                                {
                                    allControllers = (from controllerTimeZones in pdc.SCPTimeZones
                                                      where controllerTimeZones.TimeZone_ID == _argument2
                                                      select controllerTimeZones.SCP_ID.Value).ToList();
                                }
                                else if (type == ActionTypes.GrantAccess || type == ActionTypes.UnlockDoor)
                                {
                                    allControllers = (from controllerAccessAreas in pdc.SCPAccessAreas
                                                      where controllerAccessAreas.AccessArea_ID == _argument2
                                                      select controllerAccessAreas.SCP_ID.Value).ToList();
                                }

                                // For any other action type allControllers stays empty, so every
                                // controller is removed here. Example: controllers 1, 2 and 3 with
                                // allControllers 1 and 3 leave 1 and 3.
                                List<short> invalidControllerIds = new List<short>();
                                foreach (short controllerId in _controllers)
                                {
                                    if (!allControllers.Contains(controllerId))
                                    {
                                        invalidControllerIds.Add(controllerId);
                                    }
                                }

                                // Removal happens in a second pass, because removing items from
                                // _controllers while enumerating it would throw.
                                foreach (short controllerId in invalidControllerIds)
                                {
                                    _controllers.Remove(controllerId);
                                }
                            }
                        }

                        // Then we Insert Controller Selections
                        if (_controllers.Count > 0)
                        {
                            // Inserts one GlobalActionController row per remaining controller id
                            // in a single submit. A duplicate id in _controllers gives duplicate
                            // rows.
                            Collection<GlobalActionController> actionControllers = new Collection<GlobalActionController>();
                            foreach (short controllerId in _controllers)
                            {
                                GlobalActionController actionController = new GlobalActionController();

                                actionController.GlobalAction_ID = _actionId;
                                actionController.Controller_ID = controllerId;
                                actionControllers.Add(actionController);
                            }

                            pdc.GlobalActionControllers.InsertAllOnSubmit(actionControllers);
                            pdc.SubmitChanges();
                        }

                        // Output pattern time zone entries are recreated for the remaining
                        // controllers once the old ones have been deleted above. An Argument2 of
                        // -1 means there is no pattern.
                        if ((type == ActionTypes.SetOutputPattern) && (_argument2 != -1)) // Output Pattern ID
                        {
                            CreateSCPTimeZoneEntries((short)_argument2);
                        }

                        // Now we update the RequiresRemoteHost for all related action groups
                        List<GlobalActionGroup> actionGroups = new List<GlobalActionGroup>();
                        // Null links are skipped. Unlike Delete, this loop does not filter out
                        // repeated groups.
                        foreach (GlobalActionGroupAction gaga in action.GlobalActionGroupActions)
                        {
                            if (gaga != null)
                            {
                                actionGroups.Add(gaga.GlobalActionGroup);
                            }
                        }
                        // Runs after the selection changes have been submitted, so the helper sees
                        // the updated action state.
                        GlobalTriggerHelper.UpdateRemoteHostRequired(pdc, actionGroups);
                    }
                }
                // Runs even when no GlobalAction row was found.
                base.Update();
            }
            catch (IDDataException) // IMPORTANT: Don't wrap an IDDataException
            {
                // The IDDataException is not wrapped. The handler sees an OperationAbortException,
                // and the original exception is rethrown if the handler returns true.
                if (AppContext.One.ExHandler.Handle(new OperationAbortException()))
                {
                    throw; // People choosing Retry or Ignore should not receive the ExceptionFailAccessBoUpdate on subsequent retries
                }
            }
            catch (Exception ex)
            {
                // Any other failure is wrapped once with this type's name.
                UpdateDataException ude = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, new object[] { GetType().Name });
                if (AppContext.One.ExHandler.Handle(ude))
                {
                    throw ude;
                }
            }
        }

        /// <summary>
        /// Deletes The Current Action From The Current Global Action Group
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // A new change result is made for every delete. It uses the in-memory state,
                    // unlike the static Delete, which reads the stored row.
                    _changeResult = new DownloadChangeResult();
                    // Example: manual selection of a single controller with _controllerId 4 gives
                    // a TimeMode change for controller 4. Automatic selection gives an empty
                    // result.
                    if (!IsHostCommunicationRequired && (_controllerId != -1)) // maps to legacy deltas, no host communication and controller has been selected
                    {
                        _changeResult.ChangeType = DownloadChangeType.TimeMode;
                        _changeResult.ControllersAffected.Add(_controllerId);
                    }

                    var action = (from actions in pdc.GlobalActions
                                  where actions.GlobalAction_ID == _actionId
                                  select actions).SingleOrDefault();
                    if (action != null)
                    {
                        // The groups are gathered before the delete, while the link rows can still
                        // be navigated. Contains keeps each group only once.
                        List<GlobalActionGroup> actionGroups = new List<GlobalActionGroup>();
                        foreach (GlobalActionGroupAction gaga in action.GlobalActionGroupActions)
                        {
                            if ((gaga != null) && !actionGroups.Contains(gaga.GlobalActionGroup))
                            {
                                actionGroups.Add(gaga.GlobalActionGroup);
                            }
                        }

                        // The action row is submitted first. Its group links and controller rows
                        // are then removed by query in a second submit.
                        pdc.GlobalActions.DeleteOnSubmit(action);
                        pdc.SubmitChanges();

                        // Mass Delete All Relations
                        var actionGroupActionTransform = from actionGroupActions in pdc.GlobalActionGroupActions
                                                         where actionGroupActions.GlobalAction_ID == _actionId
                                                         select actionGroupActions;
                        pdc.GlobalActionGroupActions.DeleteAllOnSubmit(actionGroupActionTransform);
                        pdc.GlobalActionControllers.DeleteAllOnSubmit(
                            from actionControllers in pdc.GlobalActionControllers
                            where actionControllers.GlobalAction_ID == _actionId
                            select actionControllers);
                        pdc.SubmitChanges();

                        // Reorder The Global Action Group Actions
                        foreach (GlobalActionGroup actionGroup in actionGroups)
                        {
                            // The group is reloaded from the database so its action list no longer
                            // contains the deleted link.
                            pdc.Refresh(RefreshMode.OverwriteCurrentValues, actionGroup);

                            // Sequence numbers are renumbered from 0 in their current order.
                            // Example: 0, 1 and 2 with the action at 1 removed leave 0 and 2,
                            // which become 0 and 1.
                            List<GlobalActionGroupAction> actionGroupActions = (from gaga in actionGroup.GlobalActionGroupActions orderby gaga.SequenceNumber select gaga).ToList();
                            for (short actionIndex = 0; actionIndex < actionGroupActions.Count; actionIndex++)
                            {
                                GlobalActionGroupAction originalActionGroupAction = actionGroupActions[actionIndex];
                                GlobalActionGroupAction reorderedActionGroupAction = new GlobalActionGroupAction();

                                reorderedActionGroupAction.GlobalAction_ID = originalActionGroupAction.GlobalAction_ID;
                                reorderedActionGroupAction.SequenceNumber = actionIndex;
                                reorderedActionGroupAction.GlobalActionGroup_ID = originalActionGroupAction.GlobalActionGroup_ID;

                                // bug inside Linq2SQL. It modifies the DB on submitChanges without calling DeleteOnSubmit.
                                // So do it in these steps: 1) delete original relation
                                //                          2) write down modifications to DB
                                //                          3) make an insert of modified relation
                                pdc.GlobalActionGroupActions.DeleteOnSubmit(originalActionGroupAction);
                                pdc.SubmitChanges();
                                pdc.GlobalActionGroupActions.InsertOnSubmit(reorderedActionGroupAction);
                                pdc.SubmitChanges();
                            }
                        }

                        // delete any remaining SCPTimeZone for the controllers. Needed because of delete during download
                        // of old global action
                        foreach (short controllerId in _controllers)
                        {
                            // Uses the in-memory _controllers list from the last Read or Update,
                            // not the controller rows that were just deleted.
                            SCPTimeZone.Delete(pdc, controllerId);
                        }

                        // Runs after renumbering, so each group is updated against its remaining
                        // actions.
                        GlobalTriggerHelper.UpdateRemoteHostRequired(pdc, actionGroups);
                    }
                }
                // The base delete runs even when no GlobalAction row matched _actionId.
                base.Delete();
            }
            catch (DeleteDataException dde) // IMPORTANT: Don't wrap the first exception,
            {                               // otherwise the user receives multiple warnings.
                // An existing DeleteDataException is passed on unwrapped, and rethrown only if the
                // handler returns true.
                if (AppContext.One.ExHandler.Handle(dde))
                {
                    throw; // People choosing Retry or Ignore should not receive the ExceptionFailAccessBoDelete on subsequent retries
                }
            }
            catch (Exception ex)
            {
                // Any other failure is wrapped once with this type's name.
                DeleteDataException dde = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, new object[] { GetType().Name });
                if (AppContext.One.ExHandler.Handle(dde))
                {
                    throw dde;
                }
            }
        }

        //--- INTERFACE BEHAVIOR

        /// <summary>
        /// Gets The Property Dialog For A Given Database Object
        /// </summary>
        [Localizable(false)]
        public override PropertiesBase GetPropertiesDialog()
        {
            // The properties dialog for this object is a WPF dialog not a WinForm dialog.
            // If you are getting this exception, you may be calling the wrong method.
            throw new NotImplementedException("Global Trigger Objects Use A WPF Properties Dialog And Not A WinForm Properties Dialog.");
        }

        /// <summary>
        /// Validates The Current User Has Update + Read Permissions For Tree Action
        /// </summary>
        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            bool bResult = true;
            // The result is simply the helper's answer for _nodeId, because it is ANDed into an
            // initial true.
            bResult &= SecurityPermissionHelper.UserHasComponentPermissionForGlobalTriggerAction(_nodeId, permissionType);
            return bResult;
        }

        #endregion

        #region Static Methods

        internal static DownloadChangeResult Delete(LinkNode linkNode)
        {
            // Returned as first built when no row matches the link node or when the handler
            // swallows an error.
            DownloadChangeResult result = new DownloadChangeResult();
            try
            {
                using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var action = (from actions in pdc.GlobalActions
                                  where actions.GlobalAction_ID == linkNode.Id
                                  select actions).SingleOrDefault();
                    if (action != null)
                    {
                        // The download target comes from the stored row. Only a per-controller
                        // action with a real SCP_ID marks a controller.
                        if (!IsActionCrossController(action) && (action.SCP_ID != -1))
                        {
                            result.ChangeType = DownloadChangeType.TimeMode;
                            result.ControllersAffected.Add(action.SCP_ID);
                        }

                        // Each group is collected once, before the delete removes the links used
                        // to reach it.
                        List<GlobalActionGroup> actionGroups = new List<GlobalActionGroup>();
                        foreach (GlobalActionGroupAction gaga in action.GlobalActionGroupActions)
                        {
                            if ((gaga != null)  && !actionGroups.Contains(gaga.GlobalActionGroup))
                            {
                                actionGroups.Add(gaga.GlobalActionGroup);
                            }
                        }

                        // Loaded before the delete so DeleteUnusedSCPTimeZoneEntries still sees the controllers.
                        action.GlobalActionControllers.Load();

                        // Deletion order: the action row first, then its group links and
                        // controller rows, then group renumbering, then the tree node and its
                        // security. Time zone cleanup comes last.
                        pdc.GlobalActions.DeleteOnSubmit(action);
                        pdc.SubmitChanges();

                        // Mass Delete All Relations
                        var actionGroupActionTransform = from actionGroupActions in pdc.GlobalActionGroupActions
                                                         where actionGroupActions.GlobalAction_ID == linkNode.Id
                                                         select actionGroupActions;
                        pdc.GlobalActionGroupActions.DeleteAllOnSubmit(actionGroupActionTransform);
                        pdc.GlobalActionControllers.DeleteAllOnSubmit(
                            from actionControllers in pdc.GlobalActionControllers
                            where actionControllers.GlobalAction_ID == linkNode.Id
                            select actionControllers);
                        pdc.SubmitChanges();

                        // Reorder The Global Action Group Actions
                        foreach (GlobalActionGroup actionGroup in actionGroups)
                        {
                            pdc.Refresh(RefreshMode.OverwriteCurrentValues, actionGroup);

                            List<GlobalActionGroupAction> actionGroupActions = (from gaga in actionGroup.GlobalActionGroupActions orderby gaga.SequenceNumber select gaga).ToList();
                            for (short actionIndex = 0; actionIndex < actionGroupActions.Count; actionIndex++)
                            {
                                GlobalActionGroupAction originalActionGroupAction = actionGroupActions[actionIndex];
                                GlobalActionGroupAction reorderedActionGroupAction = new GlobalActionGroupAction();

                                reorderedActionGroupAction.GlobalAction_ID = originalActionGroupAction.GlobalAction_ID;
                                reorderedActionGroupAction.SequenceNumber = actionIndex;
                                reorderedActionGroupAction.GlobalActionGroup_ID = originalActionGroupAction.GlobalActionGroup_ID;

                                // bug inside Linq2SQL. It modifies the DB on submitChanges without calling DeleteOnSubmit.
                                // So do it in these steps: 1) delete original relation
                                //                          2) write down modifications to DB
                                //                          3) make an insert of modified relation
                                pdc.GlobalActionGroupActions.DeleteOnSubmit(originalActionGroupAction);
                                pdc.SubmitChanges();
                                pdc.GlobalActionGroupActions.InsertOnSubmit(reorderedActionGroupAction);
                                pdc.SubmitChanges();
                            }
                        }

                        // Removes the tree node for this link and then its security entries. The
                        // username is passed to the stored procedure.
                        pdc.ID_NodeDelete(linkNode.UiId, linkNode.Id, AppContext.One.Settings.Username);
                        linkNode.DeleteSecurity();

                        // Runs after renumbering, so each group is updated against its remaining
                        // actions.
                        GlobalTriggerHelper.UpdateRemoteHostRequired(pdc, actionGroups);

                        // delete any remaining SCPTimeZone for the controllers. Needed because of delete during download
                        // of old global action
                        DeleteUnusedSCPTimeZoneEntries(action);
                    }
                }
            }
            catch (DeleteDataException dde) // IMPORTANT: Don't wrap the first exception,
            {                               // otherwise the user receives multiple warnings.
                if (AppContext.One.ExHandler.Handle(dde))
                {
                    throw; // People choosing Retry or Ignore should not receive the ExceptionFailAccessBoDelete on subsequent retries
                }
            }
            catch (Exception ex)
            {
                DeleteDataException dde = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, new object[] { typeof(TriggerAction).Name });
                if (AppContext.One.ExHandler.Handle(dde))
                {
                    throw dde;
                }
            }
            // The caller gets the affected controllers even though the action no longer exists.
            return result;
        }

        private static bool IsActionCrossController(GlobalAction action)
        {
            // Applies the same rules as IsHostCommunicationRequired to a stored row. The
            // controller count comes from its GlobalActionControllers, and a null action type
            // counts as different from SingleControllerActionType.
            bool result = false;
            if (action.IsControllerSelectionAutomatic.HasValue && action.IsControllerSelectionAutomatic.Value) // automatic selection?
            {
                result = true;
            }
            else if (action.IsControllerSelectionAutomatic.HasValue && !action.IsControllerSelectionAutomatic.Value) // manual selection
            {
                if (action.GlobalActionControllers.Count > 1) // more than one controller?
                {
                    result = true;
                }
                else
                {
                    result = false;
                }
            }
            // Global triggers version below 4.0.0.0 don't have controller auto/multi-selection support
            else if (!action.SCPActionType_ID.HasValue || (action.SCPActionType_ID.Value != SingleControllerActionType)) // this action type can be associated with a single controller
            {
                // With no selection mode and a type other than SingleControllerActionType, an
                // SCP_ID of -1 makes the action cross controller.
                if (action.SCP_ID == -1)
                {
                    result = true;
                }
                else
                {
                    result = false;
                }
            }
            else // only one controller is selected, it gets downloaded as part of zone actions to the single controller
            {
                result = false;
            }
            return result;
        }

        [Localizable(false)]
        private static void DeleteUnusedSCPTimeZoneEntries(GlobalAction action)
        {
            try
            {
                // A separate context is used. The controller rows were loaded on the action before
                // the delete, so the loop still sees them.
                using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Each selected controller's SCPTimeZone entries are deleted through this
                    // context.
                    if (action.GlobalActionControllers != null)
                    {
                        foreach (GlobalActionController gac in action.GlobalActionControllers)
                        {
                            SCPTimeZone.Delete(pdc, gac.Controller_ID);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are traced and handed to the handler but not rethrown, so the static
                // Delete still returns its result.
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }
        #endregion
    }
}
