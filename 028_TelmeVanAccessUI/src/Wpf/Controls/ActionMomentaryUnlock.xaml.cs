/*
 * Holds the settings of a momentary-unlock action: strike, held-open and pre-alarm times in text
 * boxes, a floor or rack-door choice in a combo box, and a use-defaults check box that forces them
 * all to 0. InitializeControl or InitializeControlForElevatorGroup must run first, because they
 * choose which fields are visible and fill the combo box that FloorNumber, ElevatorFloors and the
 * tooltip handler read. Every getter and setter checks the check box, so a caller restoring saved
 * settings should set UseDefaults before the other values. The two initializers fill the combo box
 * with different item types, DataRowView rows or ElevatorGroupFloor objects, and the selection
 * handler accepts both.
 */
using TelmeVan;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

using TelmeVan.Access.Common.Helper;

namespace TelmeVan.AccessUI.Wpf.Controls {
    /// <summary>
    /// Interaction logic for ActionMomentaryUnlock.xaml
    /// </summary>
    public partial class ActionMomentaryUnlock : UserControl {
        /// <summary>
        /// Every field is written with this value, and every getter returns it, while defaults are
        /// in use; for the combo box it is an index, so it selects the first entry.
        /// </summary>
        internal const int DEFAULT_VALUE = 0;

        #region properties

        /// <summary>
        /// Reads IsChecked.Value, so the check box must hold true or false; an indeterminate (null)
        /// state throws InvalidOperationException here and in every property below.
        /// </summary>
        public Boolean UseDefaults {
            get {
                return _checkBoxUseDefaults.IsChecked.Value;
            }
            set {
                _checkBoxUseDefaults.IsChecked = value;
            }
        }

        public Int16 StrikeTime {
            get {
                // Returns 0 while defaults are on, whatever the text box shows; otherwise it
                // parses the text, so non-numeric text throws FormatException and numbers beyond
                // the Int16 range throw OverflowException.
                if( _checkBoxUseDefaults.IsChecked.Value ) {
                    return DEFAULT_VALUE;
                }

                return Convert.ToInt16( _textBoxStrikeTime.Text );
            }
            set {
                // With defaults on, the passed value is discarded and 0 is shown instead; for
                // example, setting 5 displays "0".
                if( _checkBoxUseDefaults.IsChecked.Value ) {
                    _textBoxStrikeTime.Text = DEFAULT_VALUE.ToString().Trim();
                    return;
                }

                _textBoxStrikeTime.Text = value.ToString().Trim();
            }
        }


        public Int16 HeldOpenTime {
            get {
                // Same rule as StrikeTime: 0 while defaults are on, otherwise the parsed held-open
                // text.
                if( _checkBoxUseDefaults.IsChecked.Value ) {
                    return DEFAULT_VALUE;
                }

                return Convert.ToInt16( _textBoxHeldOpen.Text );
            }
            set {
                if( _checkBoxUseDefaults.IsChecked.Value ) {
                    _textBoxHeldOpen.Text = DEFAULT_VALUE.ToString().Trim();
                    return;
                }

                _textBoxHeldOpen.Text = value.ToString().Trim();
            }
        }

        public Int16 HeldOpenPreAlarmTime {
            get {
                // Same rule again for the pre-alarm text box.
                if( _checkBoxUseDefaults.IsChecked.Value ) {
                    return DEFAULT_VALUE;
                }

                return Convert.ToInt16( _textBoxPreAlarm.Text );
            }
            set {
                if( _checkBoxUseDefaults.IsChecked.Value ) {
                    _textBoxPreAlarm.Text = DEFAULT_VALUE.ToString().Trim();
                    return;
                }

                _textBoxPreAlarm.Text = value.ToString().Trim();
            }
        }


        public Int16 FloorNumber {
            get {
                if( _checkBoxUseDefaults.IsChecked.Value ) {
                    return DEFAULT_VALUE;
                }

                // Returns the combo box position, not the floor's Output_ID or OutputPointId; with
                // nothing selected, SelectedIndex is -1 and that is what is returned.
                return Convert.ToInt16( _comboBoxFloorNumber.SelectedIndex );
            }
            set {
                // If the combo box is empty the value is dropped, so this must be set after the
                // control is initialized.
                if( _comboBoxFloorNumber.Items.Count > 0 ) {
                    if( _checkBoxUseDefaults.IsChecked.Value ) {
                        _comboBoxFloorNumber.SelectedIndex = DEFAULT_VALUE;
                    }
                    else {
                        // If assigning the index throws, the first entry is selected instead.
                        try {
                            _comboBoxFloorNumber.SelectedIndex = value;
                        }
                        catch {
                            _comboBoxFloorNumber.SelectedIndex = DEFAULT_VALUE;

                        }
                    }
                }
            }
        }
        /// <summary>
        /// Gets the Access.Common.Helper.ElevatorGroupFloor collection.
        /// </summary>
        /// <value>The elevator floors.</value>
        public List<ElevatorGroupFloor> ElevatorFloors {
            // Builds the list of floors the unlock applies to; with no selection the list is
            // empty. The selection is cast to ElevatorGroupFloor, so this matches items loaded by
            // InitializeControlForElevatorGroup.
            get {
                List<ElevatorGroupFloor> selectedValue = new List<ElevatorGroupFloor>();
                if( _comboBoxFloorNumber.SelectedItem != null ) {
                    ElevatorGroupFloor elevatorGroupFloor = (ElevatorGroupFloor)_comboBoxFloorNumber.SelectedItem;
                    // A selection whose FloorCommand equals the combined All_Floors |
                    // Public_Floors value, or Unlock_Floor, is returned on its own.
                    if( elevatorGroupFloor.FloorCommand == (ElevatorGroupFloor.FloorType.All_Floors | ElevatorGroupFloor.FloorType.Public_Floors)
                        ||
                        elevatorGroupFloor.FloorCommand == ElevatorGroupFloor.FloorType.Unlock_Floor ) {
                        selectedValue.Add(elevatorGroupFloor);
                    }
                    else {
                        // Any other selection returns every item in the combo box marked
                        // Unlock_Floor, in list order; for example, items [A Unlock_Floor, B
                        // other, C Unlock_Floor] with B selected give [A, C].
                        foreach( ElevatorGroupFloor simpleInfo in _comboBoxFloorNumber.Items ) {
                            if( simpleInfo.FloorCommand == ElevatorGroupFloor.FloorType.Unlock_Floor ) {
                                selectedValue.Add(simpleInfo);
                            }
                        }
                    }
                }
                return selectedValue;
            }
        }
        #endregion

        public ActionMomentaryUnlock() {
            InitializeComponent();
        }

        /// <summary>
        /// Initializes the control based on source data.
        /// </summary>
        /// <param name="acrId">The ACR id.</param>
        /// <param name="isElevator">if set to <c>true</c> the ACR is for an elevator.</param>
        public void InitializeControl( Int32 acrId, Boolean isElevator, Boolean isRackReader = false ) {
            // Plain elevator readers show the floor picker and hide held-open and pre-alarm; an
            // ACR flagged as both elevator and rack reader takes the rack-reader branch below.
            if( isElevator && !isRackReader ) {
                _labelFloorNumber.Visibility = Visibility.Visible;
                _comboBoxFloorNumber.Visibility = Visibility.Visible;
                _labelPreAlarm.Visibility = Visibility.Hidden;
                _textBoxPreAlarm.Visibility = Visibility.Hidden;
                _labelHeldOpen.Visibility = Visibility.Hidden;
                _textBoxHeldOpen.Visibility = Visibility.Hidden;

                // Only the first table of the returned DataSet is bound, showing its Name column
                // and using Output_ID as the selected value.
                DataSet elevatorFloors = Lookup.GetElevatorFloors(acrId);
                _comboBoxFloorNumber.DisplayMemberPath = "Name";
                _comboBoxFloorNumber.SelectedValuePath = "Output_ID";
                _comboBoxFloorNumber.ItemsSource = elevatorFloors.Tables[0].DefaultView;
                if( _comboBoxFloorNumber.Items.Count > 0 ) {
                    _comboBoxFloorNumber.SelectedIndex = 0;
                }
                _labelFloorNumber.Content = ResUI._Floor_Number_;
            }
            else if( isRackReader ) {
                _labelFloorNumber.Visibility = Visibility.Visible;
                _comboBoxFloorNumber.Visibility = Visibility.Visible;
                _labelPreAlarm.Visibility = Visibility.Hidden;
                _textBoxPreAlarm.Visibility = Visibility.Hidden;
                _labelHeldOpen.Visibility = Visibility.Hidden;
                _textBoxHeldOpen.Visibility = Visibility.Hidden;

                DataSet outputs = Lookup.GetElevatorFloors(acrId);
                // Overwrites the first returned row in place rather than inserting one, so that
                // row's floor is replaced by the all-rack-doors entry at index 0. Rows[0] needs at
                // least one row, and the four-value array needs at least four columns.
                outputs.Tables[0].Rows[0].ItemArray = new Object[] {-1, ResUI.All_Rack_Doors,  ResUI.All_Rack_Doors, -1};
                _comboBoxFloorNumber.DisplayMemberPath = "Name";
                _comboBoxFloorNumber.SelectedValuePath = "Output_ID";
                _comboBoxFloorNumber.ItemsSource = outputs.Tables[0].DefaultView;
                if( _comboBoxFloorNumber.Items.Count > 0 ) {
                    _comboBoxFloorNumber.SelectedIndex = 0;
                }
                _labelFloorNumber.Content = ResUI.Rack_Door_;
            }
            else {
                // Non-elevator readers hide the floor picker and show the held-open and pre-alarm
                // times instead.
                _labelFloorNumber.Visibility = Visibility.Hidden;
                _comboBoxFloorNumber.Visibility = Visibility.Hidden;

                _labelPreAlarm.Visibility = Visibility.Visible;
                _textBoxPreAlarm.Visibility = Visibility.Visible;
                _labelHeldOpen.Visibility = Visibility.Visible;
                _textBoxHeldOpen.Visibility = Visibility.Visible;
            }
        }

        [SuppressMessage( "Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "TelmeVan.Premisys.OpenDataContext(System.String)" ), Localizable( false )]
        public void InitializeControlForElevatorGroup( Int32 elevatorGroupId ) {
            _labelFloorNumber.Visibility = Visibility.Visible;
            _comboBoxFloorNumber.Visibility = Visibility.Visible;
            _labelPreAlarm.Visibility = Visibility.Hidden;
            _textBoxPreAlarm.Visibility = Visibility.Hidden;
            _labelHeldOpen.Visibility = Visibility.Hidden;
            _textBoxHeldOpen.Visibility = Visibility.Hidden;

            // The data context is disposed when the block ends, after the floor list has been
            // fetched into memory and bound; the group id is narrowed to Int16 for the query.
            using( PremisysDataContext db = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) ) {
                List<ElevatorGroupFloor> floors = ElevatorGroupFloor.GetElevatorGroupFloorList(db, ( Int16 )elevatorGroupId, false );
                // Items here are ElevatorGroupFloor objects bound by property name, the shape
                // ElevatorFloors and the second branch of the tooltip handler expect.
                _comboBoxFloorNumber.DisplayMemberPath = "OutputPointName";
                _comboBoxFloorNumber.SelectedValuePath = "OutputPointId";
                _comboBoxFloorNumber.ItemsSource = floors;
                if( _comboBoxFloorNumber.Items.Count > 0 ) {
                    _comboBoxFloorNumber.SelectedIndex = 0;
                }
            }
        }

        /// <summary>
        /// Resets every text box to 0 and selects the first floor, then disables all inputs so the
        /// values shown match what the getters return.
        /// </summary>
        private void _checkBoxUseDefaults_Checked(object sender, RoutedEventArgs e) {
            _textBoxHeldOpen.Text = DEFAULT_VALUE.ToString();
            _textBoxPreAlarm.Text = DEFAULT_VALUE.ToString();
            _textBoxStrikeTime.Text = DEFAULT_VALUE.ToString();
            if( _comboBoxFloorNumber.Items.Count > 0 ) {
                _comboBoxFloorNumber.SelectedIndex = DEFAULT_VALUE;
            }

            _textBoxHeldOpen.IsEnabled = false;
            _textBoxPreAlarm.IsEnabled = false;
            _textBoxStrikeTime.IsEnabled = false;
            _comboBoxFloorNumber.IsEnabled = false;
        }

        /// <summary>
        /// Only re-enables the inputs; the zeros written on checking stay until the user or a
        /// setter changes them.
        /// </summary>
        private void _checkBoxUseDefaults_Unchecked(object sender, RoutedEventArgs e) {
            _textBoxHeldOpen.IsEnabled = true;
            _textBoxPreAlarm.IsEnabled = true;
            _textBoxStrikeTime.IsEnabled = true;
            _comboBoxFloorNumber.IsEnabled = true;
        }

        private void _comboBoxFloorNumber_SelectionChanged( object sender, SelectionChangedEventArgs e ) {
            try {
                // The tooltip source depends on which initializer filled the list: a DataRowView's
                // Description column or an ElevatorGroupFloor's OutputPointDescription. Any other
                // case, including no selection, clears the tooltip.
                if( _comboBoxFloorNumber.SelectedItem != null && _comboBoxFloorNumber.SelectedItem is DataRowView ) {
                    DataRowView rowView = (DataRowView)_comboBoxFloorNumber.SelectedItem;
                    _comboBoxFloorNumber.ToolTip = rowView["Description"].ToString();
                }
                else if( _comboBoxFloorNumber.SelectedItem != null && _comboBoxFloorNumber.SelectedItem is ElevatorGroupFloor ) {
                    ElevatorGroupFloor outputRow = (ElevatorGroupFloor)_comboBoxFloorNumber.SelectedItem;
                    _comboBoxFloorNumber.ToolTip = outputRow.OutputPointDescription;
                }
                else {
                    _comboBoxFloorNumber.ToolTip = string.Empty;
                }
            }
            catch( Exception ex ) {
                // Errors, such as a row without a Description column, go to the application's
                // exception handler instead of escaping the event.
                AppContext.One.ExHandler.Handle( ex );
            }
        }
    }
}
