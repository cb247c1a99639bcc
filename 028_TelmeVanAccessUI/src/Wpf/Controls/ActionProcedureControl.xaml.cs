/*
 * Edits a procedure action: three radio buttons choose resume, execute or abort, read and written
 * through Command as 0, 1 or 2, and a combo box lists the action groups that belong to the chosen
 * procedure. InitializeControl must fill the combo box before ActionGroup is set, since the setter
 * falls back to the first item. Choosing abort disables the action group list, and resume or
 * execute enable it again.
 */
using TelmeVan;
using TelmeVan.Common;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace TelmeVan.AccessUI.Wpf.Controls {
    /// <summary>
    /// Interaction logic for ActionProcedureControl.xaml
    /// </summary>
    public partial class ActionProcedureControl : UserControl {
        #region public properties

        public Int16 Command {
            get {
                Int16 rv = Int16.MinValue;
                if( _radioButtonResume.IsChecked.Value ) {
                    rv = 0;
                }
                else if( _radioButtonExecute.IsChecked.Value ) {
                    rv = 1;
                }
                else {
                    // Reached whenever neither resume nor execute is checked, so a group with no
                    // button checked also reads as 2.
                    rv = 2;
                }
                return rv;
            }
            set {
                // Values other than 0, 1 or 2 are ignored, and the current choice stays.
                switch( value ) {
                    case 0: {
                            _radioButtonResume.IsChecked = true;
                            break;
                        }
                    case 1: {
                            _radioButtonExecute.IsChecked = true;
                            break;
                        }
                    case 2: {
                            _radioButtonAbort.IsChecked = true;
                            break;
                        }
                    default: {
                            break;
                        }
                }
            }
        }

        public Int16 ActionGroup {
            get {
                // Returns the selected node's Node_ID converted to Int16, or -1 when nothing is
                // selected.
                if( _comboBoxActionGroup.SelectedValue != null ) {
                    return Convert.ToInt16( _comboBoxActionGroup.SelectedValue );
                }
                else {
                    return -1;
                }
            }
            set {
                // An id not in the list selects the first group; with an empty list nothing is
                // selected and the getter returns -1.
                _comboBoxActionGroup.SelectedValue = value;
                if( _comboBoxActionGroup.SelectedValue == null && _comboBoxActionGroup.Items.Count > 0 ) {
                    _comboBoxActionGroup.SelectedIndex = 0;
                }
            }
        }
        #endregion

        public ActionProcedureControl() {
            InitializeComponent();
        }

        [Localizable( false )]
        public void InitializeControl( Int16 procedureId,
            Dictionary<Int16, List<Int16>> mapProcedureIdToActionGroupIds,
            Dictionary<Int16, Node> mapIdToActionGroup
            ) {

            // Clearing the source first drops the previous procedure's groups before the new list
            // is bound.
            _comboBoxActionGroup.ItemsSource = null;
            // Keeps the action groups whose ids are listed for procedureId, in the dictionary's
            // enumeration order; for example, if procedure 3 maps to [5, 7] and the dictionary
            // holds 5, 6 and 7, the list shows nodes 5 and 7 and selects the first. The indexer
            // throws KeyNotFoundException when procedureId has no entry.
            List<KeyValuePair<Int16, Node>> actionGroups = mapIdToActionGroup.Where( actionGroup =>
                mapProcedureIdToActionGroupIds[ procedureId ].Contains( actionGroup.Key ) ).ToList();
            List<Node> selectableActionGroups = actionGroups.ConvertAll( actionGroup => actionGroup.Value );
            _comboBoxActionGroup.SelectedValuePath = "Node_ID";
            _comboBoxActionGroup.DisplayMemberPath = "Name";
            _comboBoxActionGroup.ItemsSource = selectableActionGroups;
            if( _comboBoxActionGroup.Items.Count > 0 ) {
                _comboBoxActionGroup.SelectedIndex = 0;
            }
        }

        private void _radioButtonAbort_Checked(object sender, RoutedEventArgs e) {
            _comboBoxActionGroup.IsEnabled = false;
        }

        private void _radioButtonExecute_Checked(object sender, RoutedEventArgs e) {
            _comboBoxActionGroup.IsEnabled = true;
        }

        private void _radioButtonResume_Checked(object sender, RoutedEventArgs e) {
            _comboBoxActionGroup.IsEnabled = true;
        }
    }
}
