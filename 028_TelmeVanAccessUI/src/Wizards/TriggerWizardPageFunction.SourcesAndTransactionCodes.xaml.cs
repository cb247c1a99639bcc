using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;
using TelmeVan.Premisys;
using Trigger = TelmeVan.AccessUI.Objects.Global.Trigger;

namespace TelmeVan.AccessUI.Wizards
{
    /// <summary>
    /// The trigger page's lists: the source items, transaction types and transaction codes of the
    /// chosen source type, and the extended filters (user level, floor, keypad digits, change of
    /// state), each filled back from the trigger's stored values when an existing trigger is edited.
    /// </summary>
    public partial class TriggerWizardPageFunction : PageFunction<Trigger>
    {
        private void LoadSourceIds(short sourceTypeId)
        {
            LoadSourceIds(sourceTypeId, false);
        }

        /// <summary>
        /// Fills the source item list with the points of the source type (each list read once and
        /// kept), preceded by the "any" choice. Time zones are read again each time; user groups
        /// (source type 129) are groups, not nodes.
        /// </summary>
        private void LoadSourceIds(short sourceTypeId, bool isEditing)
        {
            if (_queryController == null)
            {
                _queryController = LoadControllers();
            }

            if (isEditing)
            {
                // The controllers and their mode are restored before the source item is selected,
                // because automatic mode recalculates the selection when the item changes.
                _allControllers.ForEach(controller => controller.IsSelected = _trigger.Controllers.Contains(controller.Node.Node_ID));
                _radioButtonOverrideMode.IsChecked = _trigger.IsControllerSelectionAutomatic == false;
                _radioButtonAutomaticMode.IsChecked = _trigger.IsControllerSelectionAutomatic != false;
            }

            _listViewControllers.ItemsSource = _allControllers;

            _comboBoxSourceId.ItemsSource = null;
            _comboBoxSourceId.DisplayMemberPath = "Name";
            _comboBoxSourceId.SelectedValuePath = "Node_ID";

            switch ((MercurySCPTransSrcType)sourceTypeId)
            {
                case MercurySCPTransSrcType.tranSrcScpDiag:
                case MercurySCPTransSrcType.tranSrcScpCom:
                case MercurySCPTransSrcType.tranSrcScpLcl:
                    _comboBoxSourceId.ItemsSource = _queryController;
                    break;
                case MercurySCPTransSrcType.tranSrcSioDiag:
                case MercurySCPTransSrcType.tranSrcSioCom:
                case MercurySCPTransSrcType.tranSrcSioTmpr:
                case MercurySCPTransSrcType.tranSrcSioPwr:
                case MercurySCPTransSrcType.tranSrcSioEmg:
                    _comboBoxSourceId.ItemsSource = _queryIoBoard ?? (_queryIoBoard = LoadIoBoards());
                    break;
                case MercurySCPTransSrcType.tranSrcMP:
                case MercurySCPTransSrcType.tranSrcIPS:
                    _comboBoxSourceId.ItemsSource = _queryMonitorPoint ?? (_queryMonitorPoint = LoadMonitorPoints());
                    break;
                case MercurySCPTransSrcType.tranSrcCP:
                    _comboBoxSourceId.ItemsSource = _queryControlPoint ?? (_queryControlPoint = LoadControlPoints());
                    break;
                case MercurySCPTransSrcType.tranSrcACR:
                case MercurySCPTransSrcType.tranSrcAcrTmpr:
                case MercurySCPTransSrcType.tranSrcAcrDoor:
                case MercurySCPTransSrcType.tranSrcAcrRex0:
                case MercurySCPTransSrcType.tranSrcAcrRex1:
                case MercurySCPTransSrcType.tranSrcAcrTmprAlt:
                    _comboBoxSourceId.ItemsSource = _queryAccessControlReader ?? (_queryAccessControlReader = LoadAccessControlReaders());
                    break;
                case MercurySCPTransSrcType.tranSrcTimeZone:
                    LoadSourceItemsWithTimeZones();
                    break;
                case MercurySCPTransSrcType.tranSrcProcedure:
                    _comboBoxSourceId.ItemsSource = _queryProcedure ?? (_queryProcedure = LoadProcedures());
                    break;
                case MercurySCPTransSrcType.tranSrcTrigger:
                case MercurySCPTransSrcType.tranSrcTrigVar:
                    _comboBoxSourceId.ItemsSource = _queryTrigger ?? (_queryTrigger = LoadTriggers());
                    break;
                case MercurySCPTransSrcType.tranSrcMPG:
                    _comboBoxSourceId.ItemsSource = _queryAlarmPointGroup ?? (_queryAlarmPointGroup = LoadAlarmPointGroups());
                    break;
                case MercurySCPTransSrcType.tranSrcArea:
                    _comboBoxSourceId.ItemsSource = _queryAccessArea ?? (_queryAccessArea = LoadAccessAreas());
                    break;
                case MercurySCPTransSrcType.tranSrcCabinet:
                    _comboBoxSourceId.ItemsSource = _queryCabinet ?? (_queryCabinet = LoadCabinets());
                    break;
                case MercurySCPTransSrcType.tranSrcClientSystem:
                    _comboBoxSourceId.DisplayMemberPath = "display_name";
                    _comboBoxSourceId.SelectedValuePath = "group_id";
                    _comboBoxSourceId.ItemsSource = _queryGroup ?? (_queryGroup = LoadUserGroups());
                    break;
                case MercurySCPTransSrcType.transSrcNdeLock:
                    _comboBoxSourceId.ItemsSource = _queryEngageDoor ?? (_queryEngageDoor = LoadEngageDoors());
                    break;
                case MercurySCPTransSrcType.transSrcNdeGateway:
                    _comboBoxSourceId.ItemsSource = _queryEngageGateway ?? (_queryEngageGateway = LoadEngageGateways());
                    break;
                case MercurySCPTransSrcType.transSrcBuilding:
                    _comboBoxSourceId.ItemsSource = _queryBuilding ?? (_queryBuilding = LoadBuildings());
                    break;
                case MercurySCPTransSrcType.transSrcResidentDoor:
                    _comboBoxSourceId.ItemsSource = _queryResidentDoor ?? (_queryResidentDoor = LoadResidentDoors());
                    break;
                default:
                    // A source type with no points of its own offers only "any".
                    _comboBoxSourceId.ItemsSource = AppendTheAnyNode(new List<Node>().AsQueryable());
                    break;
            }

            if (isEditing)
            {
                if (_comboBoxSourceId.ItemsSource is IQueryable<Node> nodes)
                {
                    // Points and groups may share an id, so the namespace decides between them.
                    _comboBoxSourceId.SelectedItem = nodes.FirstOrDefault(node => node.Node_ID == _trigger.SourceItemId &&
                                                                                  node.NameSpace_ID == _trigger.SourceNamespaceId);
                }
                else
                {
                    _comboBoxSourceId.SelectedValue = (int)_trigger.SourceItemId;
                }
            }
            else if (_comboBoxSourceId.Items.Count > 0)
            {
                _comboBoxSourceId.SelectedIndex = 0;
            }
        }

        private void LoadTransactionTypes(short sourceTypeId)
        {
            LoadTransactionTypes(sourceTypeId, false);
        }

        /// <summary>
        /// Fills the transaction types that the source type reports, in the current culture. The
        /// change handler is detached meanwhile: the callers load the codes themselves.
        /// </summary>
        private void LoadTransactionTypes(short sourceTypeId, bool isEditing)
        {
            _comboBoxTransactionType.SelectionChanged -= _comboBoxTransactionType_SelectionChanged;

            var culture = Thread.CurrentThread.CurrentCulture.AdjustedLCID();
            var transactionTypes = (from typeSources in _context.TransactionTypeSources
                                    join types in _context.TransactionTypes on typeSources.TransactionType_ID equals types.TransactionType_ID
                                    where typeSources.SourceType_ID == sourceTypeId && types.Culture == culture
                                    select types).ToList();

            _comboBoxTransactionType.ItemsSource = transactionTypes;
            _comboBoxTransactionType.DisplayMemberPath = "Name";
            _comboBoxTransactionType.SelectedValuePath = "TransactionType_ID";
            if (isEditing)
            {
                _comboBoxTransactionType.SelectedValue = _trigger.TransactionTypeId;
            }
            else if (transactionTypes.Count > 0)
            {
                _comboBoxTransactionType.SelectedIndex = 0;
            }

            _comboBoxTransactionType.ToolTip = (_comboBoxTransactionType.SelectedItem as TransactionType)?.Description;
            _comboBoxTransactionType.SelectionChanged += _comboBoxTransactionType_SelectionChanged;
        }

        private void LoadTransactionCodes(short sourceTypeId, short transactionTypeId)
        {
            LoadTransactionCodes(sourceTypeId, transactionTypeId, false);
        }

        /// <summary>
        /// Lists the codes of the source and transaction type; an edited trigger's codes are those
        /// whose bits stand in its code map.
        /// </summary>
        private void LoadTransactionCodes(short sourceTypeId, short transactionTypeId, bool isEditing)
        {
            var transactionDefinition = new TransactionDefinition(sourceTypeId, transactionTypeId);
            _listViewTransactionCodes.ItemsSource = transactionDefinition.Items.Select(describer => new TransactionCodeSelector
            {
                TransactionCodeDescriber = describer,
                IsSelected = isEditing && (_trigger.CodeMap & describer.CodeMapValue) != 0
            }).ToList();
        }

        /// <summary>
        /// Fills the extended filter lists, shows the tab that the transaction type and codes call
        /// for and puts the trigger's stored arguments back into it.
        /// </summary>
        private void LoadFilterExtended()
        {
            _queryCosMonitorPoint = _context.ChangeOfStateFilters.OrderBy(filter => filter.ChangeOfStateFilter_ID).ToList().AsQueryable();
            // The filter table holds one list of states for both point types.
            _queryCosControlPoint = _queryCosMonitorPoint;
            _comboBoxChangeOfStateFilter.ItemsSource =
                Convert.ToInt16(_comboBoxSourceTypes.SelectedValue) == (short)MercurySCPTransSrcType.tranSrcCP ? _queryCosControlPoint : _queryCosMonitorPoint;

            // The door's change-of-state values: those of the change-of-state code fill the
            // secure list, the others the alarm list.
            var changeOfStateDoor = LookupTable.ChangeOfStateDoor;
            _comboBoxSecure.ItemsSource = changeOfStateDoor.Where(row => row.TransactionCode == ChangeOfStateSecure).ToList();
            _comboBoxAlarm.ItemsSource = changeOfStateDoor.Where(row => row.TransactionCode != ChangeOfStateSecure).ToList();

            RefreshFilterExtendedTabItems(true);

            if (_isNew || _trigger.Argument1 == InactiveValue)
            {
                return;
            }

            if (_tabItemFilterExtendedUserCommand.Visibility == Visibility.Visible)
            {
                _textBoxKeypadDigits.Text = DecodeKeypadDigits(_trigger.Argument1, _trigger.Argument2, _trigger.Argument3, _trigger.Argument4);
            }
            else if (_tabItemFilterExtendedChangeOfState.Visibility == Visibility.Visible)
            {
                _comboBoxChangeOfStateFilter.SelectedValue = _trigger.Argument1;
            }
            else if (_tabItemFilterExtendedChangeOfStateDoor.Visibility == Visibility.Visible)
            {
                var comboBox = _comboBoxSecure.Visibility == Visibility.Visible ? _comboBoxSecure : _comboBoxAlarm;
                comboBox.SelectedValue = (int)_trigger.Argument1;
            }
        }

        /// <summary>
        /// Reads back the keypad digits that the trigger stores two to an argument, first digit in
        /// the high nibble; a nibble of 15 pads an odd count and 255 marks an unused argument.
        /// </summary>
        private static string DecodeKeypadDigits(params short[] arguments)
        {
            var digits = new StringBuilder();
            foreach (var argument in arguments)
            {
                if (argument < 0 || argument == UserCommandPadTwoDigit)
                {
                    break;
                }

                foreach (var digit in new[] { argument / UserCommandMultiplier, argument % UserCommandMultiplier })
                {
                    if (digit <= UserCommandMaxDigit)
                    {
                        digits.Append(digit.ToString(CultureInfo.InvariantCulture));
                    }
                }
            }

            return digits.ToString();
        }

        /// <summary>
        /// Fills the card holder's user levels and the floors of the selected source; on the first
        /// load of an existing trigger its user level, level type, floor and trigger mode are put
        /// back.
        /// </summary>
        private void LoadCardIdSpecificInformation(bool fromLoading)
        {
            var userLevels = _context.UserLevels.Join(_context.Nodes, userLevel => userLevel.UserLevel_ID, node => node.Node_ID,
                                                      (userLevel, node) => new { userLevel, node })
                                     .Where(pair => pair.node.UI_ID == typeof(UserLevel).ToString())
                                     .OrderBy(pair => pair.node.Name)
                                     .Select(pair => new { Name = pair.node.Name, UserLevel_ID = pair.userLevel.UserLevel_ID })
                                     .ToList();
            var selectedUserLevel = _comboBoxUserLevels.SelectedValue;
            _comboBoxUserLevels.ItemsSource = userLevels;
            _comboBoxUserLevels.DisplayMemberPath = "Name";
            _comboBoxUserLevels.SelectedValuePath = "UserLevel_ID";
            _comboBoxUserLevels.SelectedValue = selectedUserLevel;

            var sourceNode = _comboBoxSourceId.SelectedItem as Node;
            _comboBoxFloors.ItemsSource = sourceNode == null
                ? new List<ElevatorFloor>()
                : _context.ElevatorFloors.Where(floor => floor.ACR_ID == sourceNode.Node_ID).OrderBy(floor => floor.FloorNumber).ToList();
            _comboBoxFloors.DisplayMemberPath = "Name";

            if (fromLoading && !_isNew)
            {
                _checkBoxEnableUserLevel.IsChecked = _trigger.Argument1 != InactiveValue;
                if (_trigger.Argument1 != InactiveValue)
                {
                    _numericUpDownUserLevelHost.Value = _trigger.Argument1 + 1;
                }

                // The manager and programmer modes are stored as their number, any other level
                // type as its id.
                var storedLevel = userLevels.FirstOrDefault(level =>
                    (_trigger.Argument2 == WiQUserLevelManagerMode || _trigger.Argument2 == WiQUserLevelProgrammerMode)
                        ? level.Name == _trigger.Argument2.ToString(CultureInfo.InvariantCulture)
                        : level.UserLevel_ID == _trigger.Argument2);
                _comboBoxUserLevels.SelectedItem = storedLevel;

                _comboBoxFloors.SelectedIndex = _trigger.Argument3;
                _checkBoxRequireTriggerMode.IsChecked = _trigger.Argument4 != InactiveValue;
            }

            if (_comboBoxUserLevels.SelectedIndex == -1 && _comboBoxUserLevels.Items.Count > 0)
            {
                _comboBoxUserLevels.SelectedIndex = 0;
            }

            HandleUserLevelCheckChanged();
        }
    }
}
