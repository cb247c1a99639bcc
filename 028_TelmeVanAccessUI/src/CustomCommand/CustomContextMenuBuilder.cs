/*
 * Builds one fixed set of context menu items for access objects (doors, door groups, control
 * points, elevator floors, cabinets) and reuses it on a shared ContextMenuStrip. The constructor
 * creates every item once, and most items get the same Click handler, which runs whatever
 * CustomCommandBase object is in the item's Tag. Each Configure method puts fresh command objects
 * into the Tags of the items it needs and appends those items to the strip. ClearCustomContextMenu
 * takes the items off the strip again and disposes their commands, so the caller should clear
 * before configuring for another object; otherwise old commands are overwritten in the Tags
 * without being disposed. The "custom pulse" entry does not use a click: it runs its command when
 * Enter is pressed in a hosted text box that holds a validated pulse time.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Services;
using TelmeVan.AccessUI.CustomCommand.EngageDoor;
using TelmeVan.AccessUI.Objects;
using static TelmeVan.Sydero.SyderoHelpers;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using CommonResUI = TelmeVan.Access.Common.ResUI;

#pragma warning disable 1591

namespace TelmeVan.AccessUI.CustomCommand
{
    /// <summary>
    /// Owns the reusable menu items and the commands placed in their Tags, but not the strip, error
    /// provider or owner form passed to it.
    /// </summary>
    public class CustomContextMenuBuilder : IDisposable
    {
        #region Private members

        /// <summary>
        /// Strip supplied by the caller; items are added to and removed from it on each
        /// configure/clear cycle.
        /// </summary>
        private ContextMenuStrip _contextMenuStrip;
        /// <summary>
        /// Used only to show and clear the validation error beside the custom pulse time text box.
        /// </summary>
        private ErrorProvider _errorProvider;
        /// <summary>
        /// Every menu item built in InitializeCustomMenu, including nested cabinet sub-items;
        /// ClearCustomContextMenu walks this list to detach items and dispose the commands in their
        /// Tags. The text box host is not in it, so it stays inside the custom pulse drop-down.
        /// </summary>
        private List<ToolStripItem> _contextMenuCustomItemList = new List<ToolStripItem>();
        private IMainFormAccessMethods _accessMethods;
        private Form _owner;
        /// <summary>
        /// Momentary unlock, unlock and lock items are shared by the door, door group and NDE door
        /// menus; unlock and lock also change their text for RMRU locks.
        /// </summary>
        private ToolStripMenuItem _contextMenuMomentaryUnlock;
        private ToolStripMenuItem _contextMenuUnlock;
        private ToolStripMenuItem _contextMenuLock;
        private ToolStripMenuItem _contextMenuAuxMomentaryUnlock;
        private ToolStripMenuItem _contextMenuAuxLock;
        private ToolStripMenuItem _contextMenuAuxUnlock;
        /// <summary>
        /// Turn on, turn off and default pulse items are shared by the control point, control point
        /// group, elevator floor and elevator floor group menus.
        /// </summary>
        private ToolStripMenuItem _contextMenuTurnOn;
        private ToolStripMenuItem _contextMenuTurnOff;
        private ToolStripMenuItem _contextMenuReturnToNormal;
        private ToolStripMenuItem _contextMenuPulseDefault;
        private ToolStripMenuItem _contextMenuPulseCustom;
        /// <summary>
        /// Cabinet items form a nested menu: the parent action, then a front and back door entry
        /// under it, and for momentary unlock a further level of fixed durations.
        /// </summary>
        private ToolStripMenuItem _contextMenuCabinetMomentaryUnlock;
        private ToolStripMenuItem _contextMenuMomentaryUnlockFrontDoor;
        private ToolStripMenuItem _contextMenuMomentaryUnlockBackDoor;
        private ToolStripMenuItem _contextMenuMomentaryUnlockFrontDoorFiveSec;
        private ToolStripMenuItem _contextMenuMomentaryUnlockFrontDoorThirtySec;
        private ToolStripMenuItem _contextMenuMomentaryUnlockFrontDoorTwoMin;
        private ToolStripMenuItem _contextMenuMomentaryUnlockFrontDoorThreeMin;
        private ToolStripMenuItem _contextMenuMomentaryUnlockFrontDoorFourMin;
        private ToolStripMenuItem _contextMenuMomentaryUnlockBackDoorFiveSec;
        private ToolStripMenuItem _contextMenuMomentaryUnlockBackDoorThirtySec;
        private ToolStripMenuItem _contextMenuMomentaryUnlockBackDoorTwoMin;
        private ToolStripMenuItem _contextMenuMomentaryUnlockBackDoorThreeMin;
        private ToolStripMenuItem _contextMenuMomentaryUnlockBackDoorFourMin;
        private ToolStripMenuItem _contextMenuCabinetUnlock;
        private ToolStripMenuItem _contextMenuCabinetLock;
        private ToolStripMenuItem _contextMenuFrontDoorUnlock;
        private ToolStripMenuItem _contextMenuFrontDoorLock;
        private ToolStripMenuItem _contextMenuBackDoorUnlock;
        private ToolStripMenuItem _contextMenuBackDoorLock;
        /// <summary>
        /// Hosts the pulse time text box inside the custom pulse drop-down so the user can type a
        /// value in the menu.
        /// </summary>
        private ToolStripControlHost _pulseTimeTextBoxHost;
        private Controls.ContextMenu.PulseTimeTextBox _pulseTimeTextBox;

        #endregion

        #region Public methods

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="owner"></param>
        /// <param name="contextMenuStrip"></param>
        /// <param name="errorProvider"></param>
        /// <param name="accessMethods"></param>
        public CustomContextMenuBuilder(Form owner, ContextMenuStrip contextMenuStrip, ErrorProvider errorProvider, IMainFormAccessMethods accessMethods)
        {
            // The error provider must be set before InitializeCustomMenu runs, because that method
            // sets the provider's icon options for the pulse text box.
            _errorProvider = errorProvider;
            _contextMenuStrip = contextMenuStrip;
            _accessMethods = accessMethods;
            _owner = owner;
            InitializeCustomMenu();
        }

        /// <summary>
        /// Removes only items that are currently on the strip, then disposes any command found in
        /// an item's Tag and sets the Tag to null, so a later click on a stale item does nothing.
        /// Nested cabinet sub-items are not on the strip itself and stay attached to their parent
        /// drop-downs; only their commands are disposed.
        /// </summary>
        public void ClearCustomContextMenu()
        {
            foreach (var item in _contextMenuCustomItemList)
            {
                // Only some items are added by a given Configure call, so the check skips the ones
                // that were never put on the strip.
                if (_contextMenuStrip.Items.Contains(item))
                {
                    _contextMenuStrip.Items.Remove(item);
                }
                // Tags that hold something other than a CustomCommandBase are left untouched.
                if (item.Tag != null && item.Tag is CustomCommandBase)
                {
                    (item.Tag as CustomCommandBase).Dispose();
                    item.Tag = null;
                }
            }
        }

        /// <summary>
        /// Adds context menu items related to Control Point to the context menu of this class instance.
        /// </summary>
        /// <param name="controlPoint"></param>
        public void ConfigureControlPointContextMenu(AccessBO controlPoint)
        {
            // Each item's Tag gets a new command bound to this control point; the shared click
            // handler later runs it.
            _contextMenuTurnOn.Tag = CommandFactory.CreateCommand<CommandControlPointTurnOn>(_owner, controlPoint, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuTurnOn);

            _contextMenuTurnOff.Tag = CommandFactory.CreateCommand<CommandControlPointTurnOff>(_owner, controlPoint, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuTurnOff);

            _contextMenuPulseDefault.Tag = CommandFactory.CreateCommand<CommandControlPointPulseDefault>(_owner, controlPoint, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuPulseDefault);

            // The custom pulse command gets its pulse time from the text box when Enter is
            // pressed, not from a click.
            _contextMenuPulseCustom.Tag = CommandFactory.CreateCommand<CommandControlPointPulseCustom>(_owner, controlPoint, _accessMethods);
            // Resets the text to "0" and clears any error so input or an error icon from an
            // earlier menu does not show again.
            _pulseTimeTextBox.TextBox.Text = "0";
            _errorProvider.SetError(_pulseTimeTextBox, string.Empty);
            _contextMenuStrip.Items.Add(_contextMenuPulseCustom);
        }

        /// <summary>
        /// Adds context menu items related to Control Point Group to the context menu of this class instance.
        /// </summary>
        /// <param name="controlPointGroup"></param>
        public void ConfigureControlPointGroupContextMenu(AccessBO controlPointGroup)
        {
            // Same four items as the control point menu, bound to group commands instead.
            _contextMenuTurnOn.Tag = CommandFactory.CreateCommand<CommandControlPointGroupTurnOn>(_owner, controlPointGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuTurnOn);

            _contextMenuTurnOff.Tag = CommandFactory.CreateCommand<CommandControlPointGroupTurnOff>(_owner, controlPointGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuTurnOff);

            _contextMenuPulseDefault.Tag = CommandFactory.CreateCommand<CommandControlPointGroupPulseDefault>(_owner, controlPointGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuPulseDefault);

            _contextMenuPulseCustom.Tag = CommandFactory.CreateCommand<CommandControlPointGroupPulseCustom>(_owner, controlPointGroup, _accessMethods);
            // Resets the pulse text and error state for the same reason as in the control point
            // menu.
            _pulseTimeTextBox.TextBox.Text = "0";
            _errorProvider.SetError(_pulseTimeTextBox, string.Empty);
            _contextMenuStrip.Items.Add(_contextMenuPulseCustom);
        }

        /// <summary>
        /// Adds context menu items related to Door Group to the context menu of this class instance.
        /// </summary>
        /// <param name="doorGroup"></param>
        public void ConfigureDoorGroupContextMenu(AccessBO doorGroup)
        {
            // Restores the normal Unlock and Lock labels, because an earlier NDE door
            // configuration for an RMRU lock may have relabelled the shared items.
            SetContextMenuText(false);
            _contextMenuMomentaryUnlock.Tag = CommandFactory.CreateCommand<CommandDoorGroupMomentaryUnlock>(_owner, doorGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuMomentaryUnlock);

            _contextMenuUnlock.Tag = CommandFactory.CreateCommand<CommandDoorGroupUnlock>(_owner, doorGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuUnlock);

            _contextMenuLock.Tag = CommandFactory.CreateCommand<CommandDoorGroupLock>(_owner, doorGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuLock);
        }

        /// <summary>
        /// Chooses entries by the door's namespace. For example, an RMRU lock whose model is not
        /// RMRU_2_Local gets no momentary unlock, and its unlock and lock entries carry the Dog and
        /// Undog texts; a LinkedSchlageControl door gets only momentary unlock; a LinkedCteLock
        /// door gets momentary unlock, unlock and lock plus the three auxiliary entries.
        /// </summary>
        public void ConfigureNdeDoorContextMenu(AccessBO door)
        {
            var isOffline = door.NameSpaceID == NameSpaceIdEnum.LinkedSchlageControl;
            var isRmruLock = door.NameSpaceID == NameSpaceIdEnum.LinkedRmruLock;
            // The cast to EngageLock runs only when isRmruLock is true, because && stops
            // evaluating as soon as the left side is false.
            var isRmruLocal = isRmruLock && ((EngageLock)door).Model == EngageModelHelper.EngageModel.RMRU_2_Local;
            SetContextMenuText(isRmruLock);
            // The Tag is set even when the item is not shown; since the item is in the custom item
            // list, ClearCustomContextMenu still disposes this command.
            _contextMenuMomentaryUnlock.Tag = CommandFactory.CreateCommand<CommandEngageDoorMomentaryUnlock>(_owner, door, _accessMethods);
            if (!isRmruLock)
                _contextMenuStrip.Items.Add(_contextMenuMomentaryUnlock);

            // Offline doors and local RMRU locks stop here, so at most the momentary unlock entry
            // has been added.
            if (isOffline || isRmruLocal)
                return;

            _contextMenuUnlock.Tag = CommandFactory.CreateCommand<CommandEngageDoorUnlock>(_owner, door, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuUnlock);

            _contextMenuLock.Tag = CommandFactory.CreateCommand<CommandEngageDoorLock>(_owner, door, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuLock);

            // Auxiliary entries are added only for CTE locks and only after the main unlock and
            // lock entries.
            if (door.NameSpaceID == NameSpaceIdEnum.LinkedCteLock)
            {
                _contextMenuAuxMomentaryUnlock.Tag = CommandFactory.CreateCommand<EngageDoor.CommandEngageDoorAuxMomentaryUnlock>(_owner, door, _accessMethods);
                _contextMenuStrip.Items.Add(_contextMenuAuxMomentaryUnlock);

                _contextMenuAuxUnlock.Tag = CommandFactory.CreateCommand<EngageDoor.CommandEngageDoorAuxUnlock>(_owner, door, _accessMethods);
                _contextMenuStrip.Items.Add(_contextMenuAuxUnlock);

                _contextMenuAuxLock.Tag = CommandFactory.CreateCommand<EngageDoor.CommandEngageDoorAuxLock>(_owner, door, _accessMethods);
                _contextMenuStrip.Items.Add(_contextMenuAuxLock);
            }
        }

        /// <summary>
        /// Relabels the shared unlock and lock items. Every door and door group configure path
        /// calls it first, so the labels always match the current object.
        /// </summary>
        private void SetContextMenuText(bool isRmruLock)
        {
            _contextMenuUnlock.Text = isRmruLock ? CommonResUI.CustomContextMenuBuilder_ConfigureNdeDoorContextMenu_Dog : CommonResUI._Unlock;
            _contextMenuLock.Text = isRmruLock ? CommonResUI.CustomContextMenuBuilder_ConfigureNdeDoorContextMenu_Undog : CommonResUI._Lock;
        }

        /// <summary>
        /// Adds context menu items related to Door  to the context menu of this class instance.
        /// </summary>
        /// <param name="door"></param>
        public void ConfigureDoorContextMenu(AccessBO door)
        {
            // Resets the labels to Unlock and Lock before reusing the shared door items.
            SetContextMenuText(false);
            _contextMenuMomentaryUnlock.Tag = CommandFactory.CreateCommand<CommandDoorMomentaryUnlock>(_owner, door, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuMomentaryUnlock);

            _contextMenuUnlock.Tag = CommandFactory.CreateCommand<CommandDoorUnlock>(_owner, door, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuUnlock);

            _contextMenuLock.Tag = CommandFactory.CreateCommand<CommandDoorLock>(_owner, door, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuLock);
        }

        /// <summary>
        /// Adds context menu items related to Elevator Floor to the context menu of this class instance.
        /// </summary>
        /// <param name="elevatorFloor"></param>
        public void ConfigureElevatorFloorContextMenu(AccessBO elevatorFloor)
        {
            // Elevator floor menus use the shared return-to-normal item instead of the custom
            // pulse item.
            _contextMenuTurnOn.Tag = CommandFactory.CreateCommand<CommandElevatorFloorTurnOn>(_owner, elevatorFloor, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuTurnOn);

            _contextMenuTurnOff.Tag = CommandFactory.CreateCommand<CommandElevatorFloorTurnOff>(_owner, elevatorFloor, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuTurnOff);

            _contextMenuPulseDefault.Tag = CommandFactory.CreateCommand<CommandElevatorFloorPulse>(_owner, elevatorFloor, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuPulseDefault);

            _contextMenuReturnToNormal.Tag = CommandFactory.CreateCommand<CommandElevatorFloorReturnToNormal>(_owner, elevatorFloor, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuReturnToNormal);
        }

        /// <summary>
        /// Adds context menu items related to Elevator Floor Group to the context menu of this class instance.
        /// </summary>
        /// <param name="elevatorFloorGroup"></param>
        public void ConfigureElevatorFloorGroupContextMenu(AccessBO elevatorFloorGroup)
        {
            // Same item set as the single elevator floor menu, bound to group commands.
            _contextMenuTurnOn.Tag = CommandFactory.CreateCommand<CommandElevatorFloorGroupTurnOn>(_owner, elevatorFloorGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuTurnOn);

            _contextMenuTurnOff.Tag = CommandFactory.CreateCommand<CommandElevatorFloorGroupTurnOff>(_owner, elevatorFloorGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuTurnOff);

            _contextMenuPulseDefault.Tag = CommandFactory.CreateCommand<CommandElevatorFloorGroupPulse>(_owner, elevatorFloorGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuPulseDefault);

            _contextMenuReturnToNormal.Tag = CommandFactory.CreateCommand<CommandElevatorFloorGroupReturnToNormal>(_owner, elevatorFloorGroup, _accessMethods);
            _contextMenuStrip.Items.Add(_contextMenuReturnToNormal);
        }

        /// <summary>
        /// Adds context menu items related to Cabinet Floor to the context menu of this class instance.
        /// </summary>
        /// <param name="cabinet"></param>
        /// <param name="transClient"></param>
        /// <param name="userIdentity">The user identity the actions should be run under.</param>
        public void ConfigureCabinetContextMenu(AccessBO cabinet, ITransactionHandlingServices transClient, IDIdentity userIdentity, string computerName)
        {
            // The cast assumes the object passed is a Cabinet; IsHalfRack decides whether back
            // door entries are offered.
            var isHalfRack = ((Cabinet)cabinet).IsHalfRack();
            // Builds cabinet commands directly, without CommandFactory, so that the transaction
            // client, user identity, computer name and unlock time can be passed in.
            Func<RackTransCode, MomentaryUnlockTime, CommandCabinetAction> createActionMomentary =
                (rackTransCode, unlockTime) =>
                    new CommandCabinetAction(_owner, cabinet, _accessMethods, transClient, rackTransCode, userIdentity, computerName, unlockTime);

            // Non-timed actions use MomentaryUnlockTime.Default; for example
            // createAction(RM1_FRONT_UNLOCKED) builds a command with that code and the default
            // time.
            Func<RackTransCode, CommandCabinetAction> createAction =
                (rackTransCode) => createActionMomentary(rackTransCode, MomentaryUnlockTime.Default);

            // Front door timed unlocks always use RM1_FRONT_TIMED_UNLOCKED, and back door ones use
            // RM2_BACK_TIMED_UNLOCKED; only the duration changes between the five entries.
            Func<MomentaryUnlockTime, CommandCabinetAction> createFrontDoorActionMomentary =
                (unlockTime) => createActionMomentary(RackTransCode.RM1_FRONT_TIMED_UNLOCKED, unlockTime);

            Func<MomentaryUnlockTime, CommandCabinetAction> createBackDoorActionMomentary =
                (unlockTime) => createActionMomentary(RackTransCode.RM2_BACK_TIMED_UNLOCKED, unlockTime);

            // Each duration entry gets its own command, so the front door 30-second entry runs
            // RM1_FRONT_TIMED_UNLOCKED with MomentaryUnlockTime.Thirty.
            _contextMenuMomentaryUnlockFrontDoorFiveSec.Tag = createFrontDoorActionMomentary(MomentaryUnlockTime.Five);
            _contextMenuMomentaryUnlockFrontDoorThirtySec.Tag = createFrontDoorActionMomentary(MomentaryUnlockTime.Thirty);
            _contextMenuMomentaryUnlockFrontDoorTwoMin.Tag = createFrontDoorActionMomentary(MomentaryUnlockTime.Two);
            _contextMenuMomentaryUnlockFrontDoorThreeMin.Tag = createFrontDoorActionMomentary(MomentaryUnlockTime.Three);
            _contextMenuMomentaryUnlockFrontDoorFourMin.Tag = createFrontDoorActionMomentary(MomentaryUnlockTime.Four);

            _contextMenuMomentaryUnlockBackDoorFiveSec.Tag = createBackDoorActionMomentary(MomentaryUnlockTime.Five);
            _contextMenuMomentaryUnlockBackDoorThirtySec.Tag = createBackDoorActionMomentary(MomentaryUnlockTime.Thirty);
            _contextMenuMomentaryUnlockBackDoorTwoMin.Tag = createBackDoorActionMomentary(MomentaryUnlockTime.Two);
            _contextMenuMomentaryUnlockBackDoorThreeMin.Tag = createBackDoorActionMomentary(MomentaryUnlockTime.Three);
            _contextMenuMomentaryUnlockBackDoorFourMin.Tag = createBackDoorActionMomentary(MomentaryUnlockTime.Four);
            
            // Unlock and lock map to the UNLOCKED and SECURED transaction codes for the front
            // (RM1) and back (RM2) doors.
            _contextMenuFrontDoorUnlock.Tag = createAction(RackTransCode.RM1_FRONT_UNLOCKED);
            _contextMenuBackDoorUnlock.Tag = createAction(RackTransCode.RM2_BACK_UNLOCKED);

            _contextMenuFrontDoorLock.Tag = createAction(RackTransCode.RM1_FRONT_SECURED);
            _contextMenuBackDoorLock.Tag = createAction(RackTransCode.RM2_BACK_SECURED);

            //Add menu Items.
            _contextMenuMomentaryUnlockFrontDoor.DropDownItems.AddRange(new ToolStripItem[] { _contextMenuMomentaryUnlockFrontDoorFiveSec, _contextMenuMomentaryUnlockFrontDoorThirtySec, _contextMenuMomentaryUnlockFrontDoorTwoMin, _contextMenuMomentaryUnlockFrontDoorThreeMin, _contextMenuMomentaryUnlockFrontDoorFourMin });
            // The duration entries are added to the front and back door sub-menus on every call,
            // not only the first time.
            _contextMenuMomentaryUnlockBackDoor.DropDownItems.AddRange(new ToolStripItem[] { _contextMenuMomentaryUnlockBackDoorFiveSec, _contextMenuMomentaryUnlockBackDoorThirtySec, _contextMenuMomentaryUnlockBackDoorTwoMin, _contextMenuMomentaryUnlockBackDoorThreeMin, _contextMenuMomentaryUnlockBackDoorFourMin });
            // A half rack shows front door entries only. The Remove calls take out back door
            // entries that an earlier full-rack configuration may have left in these drop-downs.
            if (isHalfRack)
            {
                // Add express actions to strip for half rack
                _contextMenuCabinetMomentaryUnlock.DropDownItems.Remove(_contextMenuMomentaryUnlockBackDoor);
                _contextMenuCabinetUnlock.DropDownItems.Remove(_contextMenuBackDoorUnlock);
                _contextMenuCabinetLock.DropDownItems.Remove(_contextMenuBackDoorLock);
                _contextMenuCabinetMomentaryUnlock.DropDownItems.Add(_contextMenuMomentaryUnlockFrontDoor);
                _contextMenuCabinetUnlock.DropDownItems.Add(_contextMenuFrontDoorUnlock);
                _contextMenuCabinetLock.DropDownItems.Add(_contextMenuFrontDoorLock);
            }
            else
            {
                // A full rack shows both front and back door entries under each of the three
                // cabinet actions.
                _contextMenuCabinetMomentaryUnlock.DropDownItems.AddRange(new ToolStripItem[] { _contextMenuMomentaryUnlockFrontDoor, _contextMenuMomentaryUnlockBackDoor });
                _contextMenuCabinetUnlock.DropDownItems.AddRange(new ToolStripItem[] { _contextMenuFrontDoorUnlock, _contextMenuBackDoorUnlock });
                _contextMenuCabinetLock.DropDownItems.AddRange(new ToolStripItem[] { _contextMenuFrontDoorLock, _contextMenuBackDoorLock });
            }
            // Only the three parent cabinet items go on the strip; the door and duration items are
            // reached through their drop-downs.
            _contextMenuStrip.Items.AddRange(new ToolStripItem[] { _contextMenuCabinetMomentaryUnlock, _contextMenuCabinetUnlock, _contextMenuCabinetLock });
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Creates every item once and attaches the shared click handler to each item that runs a
        /// command directly. Parent items that only open a drop-down (custom pulse, cabinet
        /// momentary unlock, cabinet unlock and lock, and the momentary front and back door items)
        /// get no click handler.
        /// </summary>
        private void InitializeCustomMenu()
        {

            _contextMenuMomentaryUnlock = new ToolStripMenuItem(CommonResUI._Momentary_Unlock);
            _contextMenuMomentaryUnlock.Click += ContextMenuCustomCommand_Click;

            _contextMenuUnlock = new ToolStripMenuItem(CommonResUI._Unlock);
            _contextMenuUnlock.Click += ContextMenuCustomCommand_Click;

            _contextMenuLock = new ToolStripMenuItem(CommonResUI._Lock);
            _contextMenuLock.Click += ContextMenuCustomCommand_Click;

            _contextMenuAuxMomentaryUnlock = new ToolStripMenuItem(CommonResUI.AuxMomentaryUnlock);
            _contextMenuAuxMomentaryUnlock.Click += ContextMenuCustomCommand_Click;

            _contextMenuAuxUnlock = new ToolStripMenuItem(CommonResUI.AuxUnlock);
            _contextMenuAuxUnlock.Click += ContextMenuCustomCommand_Click;

            _contextMenuAuxLock = new ToolStripMenuItem(CommonResUI.AuxLock);
            _contextMenuAuxLock.Click += ContextMenuCustomCommand_Click;

            _contextMenuTurnOn = new ToolStripMenuItem(CommonResUI._Turn_On);
            _contextMenuTurnOn.Click += ContextMenuCustomCommand_Click;

            _contextMenuTurnOff = new ToolStripMenuItem(CommonResUI._Turn_Off);
            _contextMenuTurnOff.Click += ContextMenuCustomCommand_Click;

            _contextMenuPulseDefault = new ToolStripMenuItem(CommonResUI._Pulse__Default_);
            _contextMenuPulseDefault.Click += ContextMenuCustomCommand_Click;

            _contextMenuReturnToNormal = new ToolStripMenuItem(CommonResUI._Return_To_Normal);
            _contextMenuReturnToNormal.Click += ContextMenuCustomCommand_Click;


            // Custom pulse has no click handler; its command runs from the text box's KeyDown
            // handler.
            _contextMenuPulseCustom = new ToolStripMenuItem(CommonResUI._Pulse__Custom_);

            _pulseTimeTextBox = new Controls.ContextMenu.PulseTimeTextBox();
            _pulseTimeTextBoxHost = new ToolStripControlHost(_pulseTimeTextBox);
            _contextMenuPulseCustom.DropDownItems.Add(_pulseTimeTextBoxHost);

            // Moves focus to the text box when the drop-down opens, so the user can type a pulse
            // time without clicking into it.
            _contextMenuPulseCustom.DropDownOpened += (obj, e) => { _pulseTimeTextBox.TextBox.Focus(); };
            _pulseTimeTextBox.TextBox.KeyDown += PulseCustomTextBox_KeyDown;



            // The cabinet items reuse the same resource labels as the door items, but they are
            // separate objects so the two menus can each hold their own commands.
            _contextMenuCabinetMomentaryUnlock = new ToolStripMenuItem(CommonResUI._Momentary_Unlock);
            _contextMenuMomentaryUnlockFrontDoor = new ToolStripMenuItem(CommonResUI._Front_Door);
            _contextMenuMomentaryUnlockBackDoor = new ToolStripMenuItem(CommonResUI._Back_Door);

            _contextMenuMomentaryUnlockFrontDoorFiveSec = new ToolStripMenuItem(CommonResUI._5_Sec);
            _contextMenuMomentaryUnlockFrontDoorFiveSec.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockFrontDoorThirtySec = new ToolStripMenuItem(CommonResUI._30_Sec);
            _contextMenuMomentaryUnlockFrontDoorThirtySec.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockFrontDoorTwoMin = new ToolStripMenuItem(CommonResUI._2_Min);
            _contextMenuMomentaryUnlockFrontDoorTwoMin.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockFrontDoorThreeMin = new ToolStripMenuItem(CommonResUI._3_Min);
            _contextMenuMomentaryUnlockFrontDoorThreeMin.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockFrontDoorFourMin = new ToolStripMenuItem(CommonResUI._4_Min);
            _contextMenuMomentaryUnlockFrontDoorFourMin.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockBackDoorFiveSec = new ToolStripMenuItem(CommonResUI._5_Sec);
            _contextMenuMomentaryUnlockBackDoorFiveSec.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockBackDoorThirtySec = new ToolStripMenuItem(CommonResUI._30_Sec);
            _contextMenuMomentaryUnlockBackDoorThirtySec.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockBackDoorTwoMin = new ToolStripMenuItem(CommonResUI._2_Min);
            _contextMenuMomentaryUnlockBackDoorTwoMin.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockBackDoorThreeMin = new ToolStripMenuItem(CommonResUI._3_Min);
            _contextMenuMomentaryUnlockBackDoorThreeMin.Click += ContextMenuCustomCommand_Click;

            _contextMenuMomentaryUnlockBackDoorFourMin = new ToolStripMenuItem(CommonResUI._4_Min);
            _contextMenuMomentaryUnlockBackDoorFourMin.Click += ContextMenuCustomCommand_Click;



            // Parent cabinet Unlock and Lock items only open their front and back door drop-downs.
            _contextMenuCabinetUnlock = new ToolStripMenuItem(CommonResUI._Unlock);
            _contextMenuCabinetLock = new ToolStripMenuItem(CommonResUI._Lock);
            
            _contextMenuFrontDoorUnlock = new ToolStripMenuItem(CommonResUI._Front_Door);
            _contextMenuFrontDoorUnlock.Click += ContextMenuCustomCommand_Click;

            _contextMenuFrontDoorLock = new ToolStripMenuItem(CommonResUI._Front_Door);
            _contextMenuFrontDoorLock.Click += ContextMenuCustomCommand_Click;

            _contextMenuBackDoorUnlock = new ToolStripMenuItem(CommonResUI._Back_Door);
            _contextMenuBackDoorUnlock.Click += ContextMenuCustomCommand_Click;

            _contextMenuBackDoorLock = new ToolStripMenuItem(CommonResUI._Back_Door);
            _contextMenuBackDoorLock.Click += ContextMenuCustomCommand_Click;


            //Errors will appear to the right of the text box.
            _errorProvider.SetIconAlignment(_pulseTimeTextBox, ErrorIconAlignment.MiddleRight);
            //Set the padding for the icons
            _errorProvider.SetIconPadding(_pulseTimeTextBox, 1);
            // With NeverBlink the error icon is shown steadily beside the text box.
            _errorProvider.BlinkRate = 100;
            _errorProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink;

            // Registers every created item so ClearCustomContextMenu can detach it and dispose its
            // command; an item left out here would keep its command after a clear.
            _contextMenuCustomItemList.AddRange(new ToolStripMenuItem[]
            {
                _contextMenuMomentaryUnlock, _contextMenuUnlock, _contextMenuLock,
                _contextMenuAuxMomentaryUnlock, _contextMenuAuxUnlock, _contextMenuAuxLock,
                _contextMenuTurnOn, _contextMenuTurnOff, _contextMenuPulseDefault, _contextMenuReturnToNormal, _contextMenuPulseCustom,
                _contextMenuCabinetMomentaryUnlock, _contextMenuMomentaryUnlockFrontDoor, _contextMenuMomentaryUnlockBackDoor, _contextMenuMomentaryUnlockFrontDoorFiveSec, _contextMenuMomentaryUnlockFrontDoorThirtySec, _contextMenuMomentaryUnlockFrontDoorTwoMin, _contextMenuMomentaryUnlockFrontDoorThreeMin, _contextMenuMomentaryUnlockFrontDoorFourMin, _contextMenuMomentaryUnlockBackDoorFiveSec, _contextMenuMomentaryUnlockBackDoorThirtySec, _contextMenuMomentaryUnlockBackDoorTwoMin, _contextMenuMomentaryUnlockBackDoorThreeMin, _contextMenuMomentaryUnlockBackDoorFourMin,
                _contextMenuCabinetUnlock, _contextMenuCabinetLock, _contextMenuFrontDoorUnlock, _contextMenuFrontDoorLock, _contextMenuBackDoorUnlock, _contextMenuBackDoorLock
            });
        }

        /// <summary>
        /// Clears the error on every key, so an old error disappears as soon as the user edits the
        /// value. Only Enter triggers validation and execution.
        /// </summary>
        private void PulseCustomTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            _errorProvider.SetError(_pulseTimeTextBox, string.Empty);
            if (e.KeyData == Keys.Return)
            {
                if (IsPulseTimeValid(_pulseTimeTextBox.TextBox.Text))
                {
                    _errorProvider.SetError(_pulseTimeTextBox, string.Empty);
                    // Closes the strip before running the command, so the menu is gone while the
                    // command executes.
                    _contextMenuStrip.Close();
                    (_contextMenuPulseCustom.Tag as CustomCommandBase).Execute(Convert.ToInt32(_pulseTimeTextBox.TextBox.Text));
                }
                else
                {
                    // Invalid input leaves the menu open with an error icon beside the text box,
                    // so the user can correct the value.
                    _errorProvider.SetError(_pulseTimeTextBox, ResUI.VadidatePulseTimeMessage);
                }
            }
        }

        /// <summary>
        /// Accepts only whole numbers from 0 to 32767 inclusive; for example "100" is valid, while
        /// "-5", "40000", "1.5" and an empty string are not. A value that passes here also parses
        /// with Convert.ToInt32 in the caller.
        /// </summary>
        private static bool IsPulseTimeValid(string pulseTimeStr)
        {
            var retVal = false;
            var pulseTime = -1;
            if (int.TryParse(pulseTimeStr, out pulseTime) && pulseTime >= 0 && pulseTime <= 32767)
            {
                retVal = true;
            }
            return retVal;
        }

        /// <summary>
        /// Shared by all clickable items. It runs the Tag's command with no arguments and does
        /// nothing when the Tag is null, for example after ClearCustomContextMenu.
        /// </summary>
        private static void ContextMenuCustomCommand_Click(object sender, EventArgs e)
        {
            if ((sender as ToolStripItem).Tag is CustomCommandBase)
            {
                (((sender as ToolStripItem).Tag) as CustomCommandBase).Execute();
            }
        }

        #endregion

        #region IDisposable Support

        /// <summary>
        /// Detaches items and disposes their commands through ClearCustomContextMenu, then drops
        /// references to caller-owned objects without disposing them; the strip, error provider and
        /// menu items themselves are not disposed here.
        /// </summary>
        public void Dispose()
        {
            ClearCustomContextMenu();
            _contextMenuStrip = null;
            _accessMethods = null;
            _owner = null;
        }
        #endregion
    }
}
