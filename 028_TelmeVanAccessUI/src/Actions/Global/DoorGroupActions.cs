using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Services;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Data;
using TelmeVan.LookupTables;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Actions.Global
{
    /// <summary>
    /// Class used to execute actions at a door group level.  This class can control all the doors
    /// in the door group.
    /// </summary>
    public partial class DoorGroupActions : DoorActions
    {
        /// <summary>
        /// Door group object being acted upon.
        /// </summary>
        private DoorGroup _doorGroup;

        /// <summary>
        /// List of doors in the door group that have had a status report issued.
        /// </summary>
        private List<SCPReplySrAcr> _doorReports;

        /// <summary>
        /// Mapping of controller identity to global status transaction updater.
        /// </summary>
        protected Dictionary<short, GlobalStatusTransactionUpdater> _mapControllerIdToUpdater;

        /// <summary>
		/// Constructor for the door group actions class.
		/// </summary>
		/// <param name="doorGroup">DoorGroup object being displayed.</param>
        /// <param name="methods">Main form access methods.</param>
        [Localizable(false)]
        public DoorGroupActions(DoorGroup doorGroup, IMainFormAccessMethods methods)
            : base(methods)
        {
            // Initialize all the components on the forms (automatically generated)
            InitializeComponent();

            // Set up the variables
            _doorGroup = doorGroup;
            _doorReports = new List<SCPReplySrAcr>();
            _mapControllerIdToUpdater = new Dictionary<short, GlobalStatusTransactionUpdater>();

            // Add the various execution buttons on the page to a list that
            // will be disabled after clicking an execution button.
            _ExecuteButtons.Add(_ActionLookupAcrMode.ButtonExecute);
            // Every execute button is registered so that all of them are disabled after any single
            // one is clicked. This prevents two group-wide commands from overlapping.
            _ExecuteButtons.Add(_ActionMomentaryUnlock.ButtonExecute);
            _ExecuteButtons.Add(_ActionLookupLedMode.ButtonExecute);
            _ExecuteButtons.Add(_ActionTemporaryLed.ButtonExecute);
            _ExecuteButtons.Add(_ActionMaskForcedOpen.ButtonExecute);
            _ExecuteButtons.Add(_ActionMaskHeldOpen.ButtonExecute);

            // Add the event handlers for the various execution buttons on the page
            _ActionLookupAcrMode.ButtonExecute.Click += _ButtonMode_Click;
            // Each handler is attached once, here in the constructor. Attaching one again
            // elsewhere would send the command twice per click.
            _ActionLookupLedMode.ButtonExecute.Click += _ButtonLedMode_Click;
            _ActionMomentaryUnlock.ButtonExecute.Click += _ButtonMomentaryUnlock_Click;
            _ActionTemporaryLed.ButtonExecute.Click += _ButtonToggleLed_Click;
            _ActionMaskForcedOpen.ButtonExecute.Click += _ButtonForcedOpen_Click;
            _ActionMaskHeldOpen.ButtonExecute.Click += _ButtonHeldOpen_Click;

            // External users are not able to retrieve panel status
            _TabControlActions.TabPages.Remove(_TabPageStatus);

            // Load the help file
            _helpProvider.HelpNamespace = Application.StartupPath + "\\" +
                Thread.CurrentThread.CurrentUICulture.Name + "\\EvroTec.chm";
        }

        /// <summary>
        /// Get all the controllers and doors to affect.
        /// </summary>
        private Dictionary<short, List<short>> GetControllerDoorsToAffect()
        {
            return CustomCommand.CustomCommandHelper.GetControllerDoorsToAffect(_doorGroup);
        }

        /// <summary>
        /// Goes to the database and retrieves the doors in the database that have the input default access mode.
        /// </summary>
        /// <param name="acrMode">The access mode to use to select doors.</param>
        /// <returns>List of doors for the all the doors in the database that have the same default access mode as
        /// the input.</returns>
        private static List<AccessControlReader> GetDoorsWithMatchingDefaultMode(short acrMode)
        {
            using (var dac = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // This query reads every door in the database with this default mode, not just the
                // doors in the group. The caller intersects the result with the group's doors.
                var doorsSelectedQuery = from doors in dac.AccessControlReaders
                                         where
                                             doors.Reader_Cfg_ID < 4 &&
                                             doors.Default_Mode_ID == acrMode
                                         select doors;
                // ToList loads the rows before the data context is disposed. A lazy query returned
                // from here would run against a disposed context.
                return doorsSelectedQuery.ToList();
            }
        }

        /// <summary>
        /// Filters the current list of doors to affect down to the doors whose default access mode matches
        /// the input access mode and returns the resulting collection of doors.
        /// </summary>
        /// <param name="controllerDoorsDictionary">The list of doors to consider.</param>
        /// <param name="acrMode">The access mode to use when selecting the default list.</param>
        /// <returns>The filtered list.</returns>
        private static Dictionary<short, List<short>> GetLockDoorDictionary(Dictionary<short, List<short>> controllerDoorsDictionary, 
            short acrMode)
        {
            var lockControllerDoorsDictionary = new Dictionary<short, List<short>>();
            var lockDoors = GetDoorsWithMatchingDefaultMode(acrMode);
            foreach (var supposed in controllerDoorsDictionary)
            {
                var scpId = supposed.Key;
                // Matching needs both the controller ID and the door index, because door indexes
                // repeat across controllers. lockDoors is already an in-memory list, so each check
                // scans it in full and no database call is made here.
                foreach (var index in supposed.Value.Where(s => lockDoors.Any(t => t.SCP_ID == scpId && t.Mercury_ACR_Index == s)))
                {
                    if (lockControllerDoorsDictionary.ContainsKey(scpId))
                    {
                        lockControllerDoorsDictionary[scpId].Add(index);
                    }
                    else
                    {
                        lockControllerDoorsDictionary.Add(scpId, new List<short>{ index });
                    }
                }
            }
            return lockControllerDoorsDictionary;
        }

        #region Implementation of abstract base class

        /// <summary>
        /// Loads control for DoorGroupActions form.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                _LabelAcrName.Text = _doorGroup.Name;

                // Initialize the access mode combo-box with the masked access modes.
                _ActionLookupAcrMode.InitializeControl(
                   LookupTable.AcrModes,
                   "Name",
                   "ID", "Description", null /*default*/);

                // Initialize the LED mode combo-box.
                _ActionLookupLedMode.InitializeControl(
                   LookupTable.LedModes,
                   "Name",
                   "LEDMode_ID", "Description", null /*default*/);

                // Initializes collection of controls used to indicate and control the
                // temporary LED and beep on this action form.
                _ActionTemporaryLed.InitializeControl();

                // The maps are rebuilt on each load. Add throws ArgumentException if a lookup
                // table holds a duplicate ID, and the catch-all below reports it as a load
                // failure.
                _MapAcrModeIdToName = new Dictionary<short, string>();
                foreach (var dethmewShort in LookupTable.AcrModes)
                {
                    // ID is cast to short. An ID above 32767 wraps silently under the default
                    // unchecked context.
                    _MapAcrModeIdToName.Add((short)dethmewShort.ID, dethmewShort.Name);
                }
                _MapLedModeIdToName = new Dictionary<short, string>();
                foreach (var dethmewShort in LookupTable.LedModes)
                {
                    _MapLedModeIdToName.Add((short)dethmewShort.ID, dethmewShort.Name);
                }

                // This control must be initialized because several set event handlers
                // were created manually and disabled after the designer created them.
                _AcrConfigFlagsControl.InitializeControl();

                // This control must be initialized because several set event handlers
                // were created manually and disabled after the designer created them.
                _AccessPointStatusControl.InitializeControl();

                // Initialize the momentary unlock action with mostly manual control information.
                _ActionMomentaryUnlock.InitializeControl(-1, false);
            }
            catch (IDDataException idde)
            {
                // The handler decides whether the exception propagates. A true result rethrows the
                // original, and a false result leaves the form partly loaded.
                if (AppContext.One.ExHandler.Handle(idde))
                {
                    throw;
                }
            }
            catch (Exception fnoe)
            {
                // Any other exception is wrapped in a load-failure exception so the handler sees
                // one consistent type, with the original kept as the inner exception.
                var acce = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, fnoe);
                if (AppContext.One.ExHandler.Handle(acce))
                {
                    throw acce;
                }
            }
        }

        /// <summary>
        /// Sets image for the action form based on the door's configuration flags.
        /// </summary>
        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = _doorGroup.DefaultIcon;
        }

        /// <summary>
        /// Executes the forced open door mask.
        /// </summary>
        /// <returns>True if success, false otherwise.</returns>
        protected override bool ExecuteForcedOpenMaskControlCommand()
        {
            // The forced-open and held-open masks are sent with the dictionary built fresh from
            // the database, as every other group command is.
            return _Asi.DoorGroupForcedOpenMaskControlCommand(GetControllerDoorsToAffect(), _ActionMaskForcedOpen.Mask, _ResultHandler);
        }

        /// <summary>
        /// Executes the held open door mask.
        /// </summary>
        /// <returns>True if success, false otherwise.</returns>
        protected override bool ExecuteHeldOpenMaskControlCommand()
        {
            return _Asi.DoorGroupHeldOpenMaskControlCommand(GetControllerDoorsToAffect(), _ActionMaskHeldOpen.Mask, _ResultHandler);
        }

        /// <summary>
        /// Executes the LED mode command.
        /// </summary>
        /// <returns>True if success, false otherwise.</returns>
        protected override bool ExecuteLedModeCommand()
        {
            // This is the same conversion as the access mode, using the LED lookup's LEDMode_ID as
            // the value member.
            var newMode = Convert.ToInt16(_ActionLookupLedMode.SelectedValue);
            return _Asi.DoorGroupLedModeSetCommand(GetControllerDoorsToAffect(), newMode, _ResultHandler);
        }

        /// <summary>
        /// Executes the LED toggle/beep command.
        /// </summary>
        /// <returns>True if success, false otherwise.</returns>
        protected override bool ExecuteLedToggleCommand()
        {
            var onColor = _ActionTemporaryLed.OnColor;
            var offColor = _ActionTemporaryLed.OffColor;
            var onTime = _ActionTemporaryLed.OnTime;
            var offTime = _ActionTemporaryLed.OffTime;
            var repeat = _ActionTemporaryLed.Repeat;
            var beepCount = _ActionTemporaryLed.BeepCount;
            return _Asi.DoorGroupTemporaryLedControlCommand(GetControllerDoorsToAffect(), onColor, offColor, onTime, offTime, repeat, beepCount, _ResultHandler);
        }

        /// <summary>
        /// Executes the enter access mode command.
        /// </summary>
        /// <returns>True if success, false otherwise.</returns>
        protected override bool ExecuteModeCommand()
        {
            // SelectedValue is converted to short. An empty selection gives 0 from a null value,
            // and a value outside the short range throws OverflowException.
            var newMode = Convert.ToInt16(_ActionLookupAcrMode.SelectedValue);
            var controllerDoorsDictionary = GetControllerDoorsToAffect();
            // Access modes 2 and 3 each record an operator transaction for every door in the
            // group, with codes 2 and 4. Any other mode records code 3, but only for the doors
            // handled in the default branch. The mode command below is sent to the whole group
            // whatever the branch does.
            switch (newMode)
            {
                case 2:
                    AccessBO.SendUserActionTransaction(controllerDoorsDictionary, 2);
                    break;
                case 3:
                    AccessBO.SendUserActionTransaction(controllerDoorsDictionary, 4);
                    break;
                default:
                    // The transaction here is recorded only for group doors whose configured
                    // default mode equals the mode being applied. Doors being moved away from
                    // their default mode get no transaction in this branch.
                    var lockControllerDoorsDictionary = GetLockDoorDictionary(controllerDoorsDictionary, newMode);
                    // An empty dictionary means no group door has this default mode, so no
                    // transaction is sent. The mode command is still sent.
                    if (lockControllerDoorsDictionary.Any())
                    {
                        AccessBO.SendUserActionTransaction(lockControllerDoorsDictionary, 3);
                    }
                    break;
            }

            // All the specialty operator transactions are set for the new mode.
            return _Asi.DoorGroupModeSetCommand(controllerDoorsDictionary, newMode, _ResultHandler);
        }

        /// <summary>
        /// Executes momentary unlock command.
        /// </summary>
        /// <returns>True if success, false otherwise.</returns>
        protected override bool ExecuteMomentaryUnlockCommand()
        {
            var controllerDoorsDictionary = GetControllerDoorsToAffect();
            // The momentary unlock transaction is recorded before the command is sent. It is
            // recorded even if the command then returns false.
            AccessBO.SendUserActionTransaction(controllerDoorsDictionary, 1);

            var floorNumber = _ActionMomentaryUnlock.FloorNumber;
            var strikeTime = _ActionMomentaryUnlock.StrikeTime;
            var heldOpenTime = _ActionMomentaryUnlock.HeldOpenTime;
            var heldOpenPreAlarmTime = _ActionMomentaryUnlock.HeldOpenPreAlarmTime;

            // The floor, strike and held-open times are passed exactly as entered, and the same
            // values apply to every door in the group.
            return _Asi.DoorGroupMomentaryUnlockCommand(controllerDoorsDictionary, floorNumber, strikeTime, heldOpenTime, heldOpenPreAlarmTime, _ResultHandler);
        }

        /// <summary>
        /// Builds the request filter for the reports needed to be sent from the new status command.
        /// </summary>
        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            var filter = new AccessHardwareStatusFilterSpec();
            // Panel ID -1 is passed as the only filter entry. This screen removes the status tab,
            // so the filter is not tied to a specific panel.
            filter.AddPanelID(-1);
            return filter;
        }
        
        /// <summary>
        /// This is empty because status requests are not issued for a door group.
        /// </summary>
        protected override void IssueHardwareStatusRequest()
        {
        }

        /// <summary>
        /// Returning true lets every report type be unsubscribed, since this form keeps no status
        /// subscriptions of its own.
        /// </summary>
        protected override bool CanUnsubscribe(MercurySCPReplyType replyType, SCPReplyStatusReportBase report)
        {
            return true;
        }

        /// <summary>
        /// Status reports are ignored, and _doorReports is never filled by this class.
        /// </summary>
        protected override void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {
        }

        #endregion
    }
}
