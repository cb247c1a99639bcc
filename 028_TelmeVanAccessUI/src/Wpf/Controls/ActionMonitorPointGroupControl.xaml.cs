/*
 * Lets the user pick a monitor point group command from a lookup list and, only for the override
 * command (ID 2), choose between mask all and unmask all. The constructor binds the combo box and
 * selects its first command; the selection handler then shows or hides the two radio buttons and
 * sets the tooltip. For any other command the buttons are hidden and reset to mask all, so Mask
 * reads back 1 unless override is chosen.
 */
using TelmeVan.Premisys;
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using System.Windows.Controls;

namespace TelmeVan.AccessUI.Wpf.Controls {
    /// <summary>
    /// Interaction logic for ActionMonitorPointGroupControl.xaml
    /// </summary>
    public partial class ActionMonitorPointGroupControl : UserControl {
        #region public properties

        public Int32 Mask {
            get {
                Int32 mask = -1;
                // Returns 1 when the mask-all button is checked and 0 in every other case,
                // including an unset button.
                if( _radioButtonMaskAll.IsChecked.HasValue && _radioButtonMaskAll.IsChecked.Value ) {
                    mask = MASK_ALL;
                }
                else {
                    mask = UNMASK_ALL;
                }
                return mask;
            }
            set {
                // Any nonzero value counts as true; for example, 1 or 5 selects mask all and the
                // getter then returns 1, while 0 selects unmask all.
                if( Convert.ToBoolean( value ) ) {
                    _radioButtonMaskAll.IsChecked = true;
                    _radioButtonUnmaskAll.IsChecked = false;
                }
                else {
                    _radioButtonMaskAll.IsChecked = false;
                    _radioButtonUnmaskAll.IsChecked = true;
                }
            }
        }

        /// <summary>
        /// Gets the selected value.
        /// </summary>
        /// <value>The selected value.</value>
        public Int32 SelectedValue {
            get {
                if( _comboBoxCommand.SelectedItem != null ) {
                    // Reads the ID straight from the selected lookup entry; -1 means nothing is
                    // selected.
                    return ( (TelmeVan.LookupTables.IDNameDescriptionLookupTable)_comboBoxCommand.SelectedItem ).ID;
                }
                else {
                    return -1;
                }
            }
            set {
                // An ID not in the list leaves SelectedValue null, so the first command is
                // selected instead; for example, setting 99 on a non-empty list picks index 0.
                _comboBoxCommand.SelectedValue = value;
                if( _comboBoxCommand.SelectedValue == null && _comboBoxCommand.Items.Count > 0 ) {
                    _comboBoxCommand.SelectedIndex = 0;
                }
            }
        }
        #endregion

        internal const Int16 OVERRIDE_COMMAND = 2;
        internal const Int32 UNMASK_ALL = 0;
        internal const Int32 MASK_ALL = 1;

        [Localizable(false)]
        public ActionMonitorPointGroupControl() {
            InitializeComponent();

            using( PremisysDataContext db = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) ) {
                // Items are IDNameDescriptionLookupTable entries shown by Name and matched by ID,
                // which SelectedValue and the selection handler rely on.
                _comboBoxCommand.ItemsSource = LookupTables.LookupTable.MonitorPointGroupCommand;
                _comboBoxCommand.SelectedValuePath = "ID";
                _comboBoxCommand.DisplayMemberPath = "Name";
                _comboBoxCommand.SelectedIndex = 0;
            }
        }

        private void _comboBoxCommand_SelectionChanged( object sender, SelectionChangedEventArgs e ) {
            if( _comboBoxCommand.SelectedItem != null ) {
                LookupTables.IDNameDescriptionLookupTable idNameDescriptionLookupTable = (LookupTables.IDNameDescriptionLookupTable)_comboBoxCommand.SelectedItem;
                // Only the override command offers the mask choice; hiding the buttons for other
                // commands also resets them, so a stale unmask choice is not returned.
                if( idNameDescriptionLookupTable.ID == OVERRIDE_COMMAND ) {
                    _radioButtonMaskAll.Visibility = Visibility.Visible;
                    _radioButtonUnmaskAll.Visibility = Visibility.Visible;
                }
                else {
                    _radioButtonMaskAll.Visibility = Visibility.Hidden;
                    _radioButtonUnmaskAll.Visibility = Visibility.Hidden;
                    _radioButtonMaskAll.IsChecked = true;
                    _radioButtonUnmaskAll.IsChecked = false;
                }
                _comboBoxCommand.ToolTip = idNameDescriptionLookupTable.Description;
            }
            else {
                _comboBoxCommand.ToolTip = null;
            }
        }
    }
}
