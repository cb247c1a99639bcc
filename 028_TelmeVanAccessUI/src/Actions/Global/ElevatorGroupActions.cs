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

        /// <summary>The group's elevators (their readers).</summary>
        private List<AccessControlReader> ReadGroupElevators(PremisysDataContext dac)
        {
            var elevatorIds = dac.GlobalGroupPoints
                .Where(p => p.NameSpace_ID == _elevatorGroup.NameSpaceID && p.GlobalGroup_ID == _elevatorGroup.Node_ID)
                .Select(p => p.GlobalGroupPoint_ID).ToList();
            return dac.AccessControlReaders.Where(a => elevatorIds.Contains(a.ACR_ID)).ToList();
        }

        /// <summary>For each controller the Mercury indexes of the group's elevators on it.</summary>
        private Dictionary<short, List<short>> GetControllerElevatorsToAffect()
        {
            using (var dac = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                return ReadGroupElevators(dac)
                    .GroupBy(a => a.SCP_ID.Value)
                    .ToDictionary(g => g.Key, g => g.Select(a => a.Mercury_ACR_Index.Value).ToList());
            }
        }

        /// <summary>
        /// The floors of the group's elevators, each named after its elevator, after one item that
        /// stands for all of them.
        /// </summary>
        private List<ElevatorGroupFloor> GetGroupFloors()
        {
            var floors = new List<ElevatorGroupFloor>
            {
                new ElevatorGroupFloor { OutputPointId = -1, OutputPointName = _allFloorsText, FloorCommand = ElevatorGroupFloor.FloorType.AllFloors }
            };

            using (var dac = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var elevators = ReadGroupElevators(dac).ToDictionary(a => a.ACR_ID);
                var elevatorIds = elevators.Keys.ToList();
                var elevatorNamespaceId = dac.NameSpaces.Where(n => n.UI_ID == typeof(Elevator).ToString()).Select(n => n.NameSpace_ID).First();
                var elevatorNames = dac.Nodes
                    .Where(n => n.NameSpace_ID == elevatorNamespaceId && elevatorIds.Contains(n.Node_ID))
                    .ToDictionary(n => n.Node_ID, n => n.Name);

                foreach (var floor in dac.ElevatorFloors.Where(f => elevatorIds.Contains(f.ACR_ID)).OrderBy(f => f.ACR_ID).ThenBy(f => f.FloorNumber))
                {
                    var elevator = elevators[floor.ACR_ID];
                    string elevatorName;
                    elevatorNames.TryGetValue(floor.ACR_ID, out elevatorName);
                    floors.Add(new ElevatorGroupFloor(floor.Output_ID ?? -1, elevator.SCP_ID.Value, floor.FloorNumber ?? 0, elevator.ACR_ID,
                        elevatorName, elevator.Mercury_ACR_Index.Value, elevatorName + " - " + floor.Name, floor.Name,
                        ElevatorGroupFloor.FloorType.SingleFloor));
                }
            }

            return floors;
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

        protected override void IssueHardwareStatusRequest()
        {
        }

        protected override bool CanUnsubscribe(MercurySCPReplyType replyType, SCPReplyStatusReportBase report)
        {
            return true;
        }

        protected override void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {
        }
    }
}
