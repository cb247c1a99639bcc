using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Actions.Global
{
    /// <summary>
    /// Actions dialog of an elevator group: sets the access mode or LED mode of every elevator in
    /// the group, flashes their LEDs, or momentarily unlocks one or all of the group's floors. The
    /// group's elevators are reread from the database for every command. A group has no status of
    /// its own, so the status tab is removed.
    /// </summary>
    [System.ComponentModel.Localizable(false)]
    public class ElevatorGroupActions : ElevatorActions
    {
        private ElevatorGroup _elevatorGroup;
        private readonly string _allFloorsText;

        public ElevatorGroupActions(ElevatorGroup elevatorGroup, IMainFormAccessMethods methods)
            : base(methods)
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ElevatorGroupActions));
            resources.ApplyResources(this, "$this");
            Name = "ElevatorGroupActions";
            _allFloorsText = resources.GetString("AllFloors");

            _elevatorGroup = elevatorGroup;
            _ExecuteButtons.Add(_ActionLookupAcrMode.ButtonExecute);
            _ExecuteButtons.Add(_ActionMomentaryUnlock.ButtonExecute);
            _ExecuteButtons.Add(_ActionLookupLedMode.ButtonExecute);
            _ExecuteButtons.Add(_ActionTemporaryLed.ButtonExecute);
            _ActionLookupAcrMode.ButtonExecute.Click += _ButtonMode_Click;
            _ActionLookupLedMode.ButtonExecute.Click += _ButtonLedMode_Click;
            _ActionMomentaryUnlock.ButtonExecute.Click += _ButtonMomentaryUnlock_Click;
            _ActionTemporaryLed.ButtonExecute.Click += _ButtonToggleLed_Click;
            _TabControlActions.TabPages.Remove(_TabPageStatus);
        }

        /// <summary>For each controller the Mercury indexes of the group's elevators on it.</summary>
        private Dictionary<short, List<short>> GetControllerElevatorsToAffect()
        {
            return CustomCommand.CustomCommandHelper.GetControllerDoorsToAffect(_elevatorGroup);
        }

        /// <summary>
        /// The floors of the group's elevators, each named after its elevator, after one item that
        /// stands for all of them.
        /// </summary>
        private List<ElevatorGroupFloor> GetGroupFloors()
        {
            using (var dac = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                return ElevatorGroupFloor.GetElevatorGroupFloorList(dac, _elevatorGroup.Node_ID, true, _allFloorsText);
            }
        }

        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = _elevatorGroup.DefaultIcon;
        }

        protected override void LoadControls()
        {
            try
            {
                _LabelAcrName.Text = _elevatorGroup.Name;
                _ActionLookupAcrMode.InitializeControl(LookupTable.AcrModes, "Name", "ID", "Description", null);
                _ActionLookupLedMode.InitializeControl(LookupTable.LedModes, "Name", "LEDMode_ID", "Description", null);
                _ActionTemporaryLed.InitializeControl();
                // Their designer-made handlers are set up here, as in the other reader dialogs.
                _AcrConfigFlagsControl.InitializeControl();
                _AccessPointStatusControl.InitializeControl();
                _ActionMomentaryUnlock.InitializeControlForElevatorGroup(GetGroupFloors());
            }
            catch (IDDataException exIDData)
            {
                if (AppContext.One.ExHandler.Handle(exIDData)) throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var exUI = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
                if (AppContext.One.ExHandler.Handle(exUI)) throw exUI;
            }
        }

        protected override bool ExecuteModeCommand()
        {
            var acrMode = Convert.ToInt16(_ActionLookupAcrMode.SelectedValue);
            return _Asi.ElevatorGroupModeSetCommand(GetControllerElevatorsToAffect(), acrMode, _ResultHandler);
        }

        protected override bool ExecuteLedModeCommand()
        {
            var ledMode = Convert.ToInt16(_ActionLookupLedMode.SelectedValue);
            return _Asi.ElevatorGroupLedModeSetCommand(GetControllerElevatorsToAffect(), ledMode, _ResultHandler);
        }

        protected override bool ExecuteLedToggleCommand()
        {
            return _Asi.ElevatorGroupTemporaryLedControlCommand(GetControllerElevatorsToAffect(), _ActionTemporaryLed.OnColor,
                _ActionTemporaryLed.OffColor, _ActionTemporaryLed.OnTime, _ActionTemporaryLed.OffTime, _ActionTemporaryLed.Repeat,
                _ActionTemporaryLed.BeepCount, _ResultHandler);
        }

        protected override bool ExecuteMomentaryUnlockCommand()
        {
            return _Asi.ElevatorGroupMomentaryUnlockCommand(_ActionMomentaryUnlock.ElevatorFloors, _ActionMomentaryUnlock.StrikeTime,
                _ActionMomentaryUnlock.HeldOpenTime, _ActionMomentaryUnlock.HeldOpenPreAlarmTime, _ResultHandler);
        }

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            var filter = new AccessHardwareStatusFilterSpec();
            filter.AddPanelID(-1); // a group asks no single controller
            return filter;
        }

        /// <summary>
        /// Empty: a group's status is not requested (its status tab is removed).
        /// </summary>
        protected override void IssueHardwareStatusRequest()
        {
        }

        /// <summary>
        /// Every report may be unsubscribed: the group keeps no status subscriptions.
        /// </summary>
        protected override bool CanUnsubscribe(MercurySCPReplyType replyType, SCPReplyStatusReportBase report)
        {
            return true;
        }

        /// <summary>
        /// Empty: a group shows no status, so its reports are ignored.
        /// </summary>
        protected override void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {
        }
    }
}
