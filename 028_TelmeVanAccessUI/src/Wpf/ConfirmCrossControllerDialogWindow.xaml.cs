/*
 * Asks the user to confirm a cross-controller operation of one of four kinds and, on OK, can
 * switch off future prompts of that kind. The kind chosen at construction picks which user
 * preference flag the OK handler may change.
 */
using System.Windows;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Wpf
{
    /// <summary>
    /// Interaction logic for ConfirmCrossControllerDialogWindow.xaml
    /// </summary>
    public partial class ConfirmCrossControllerDialogWindow : System.Windows.Window
    {
        /// <summary>
        /// Set once in the constructor; it picks which preference flag ButtonOk_Click clears.
        /// </summary>
        CrossControllerConfirmationType _confirmationType;

        /// <summary>
        /// One member per kind of cross-controller item. Each member maps to its own
        /// HasCrossController…Confirmation preference.
        /// </summary>
        public enum CrossControllerConfirmationType
        {
            Triggers,
            Procedures,
            ActionGroups,
            Actions
        }

        public ConfirmCrossControllerDialogWindow(CrossControllerConfirmationType confirmationType)
        {
            _confirmationType = confirmationType;
            InitializeComponent();
        }

        /// <summary>
        /// Preferences change only on this path. Setting DialogResult to true closes the window
        /// when it was opened with ShowDialog.
        /// </summary>
        private void ButtonOk_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = true;

            // When the checkbox is ticked, the flag for this window's kind is set to false. For
            // example, Procedures clears HasCrossControllerProceduresConfirmation. Nullable
            // IsChecked means an unset or false box leaves every flag as it is.
            if (CheckBoxShowAgain.IsChecked == true)
            {
                var userPrefs = UserPreferencesManager.Instance();
                switch (_confirmationType)
                {
                    case CrossControllerConfirmationType.Triggers:
                        userPrefs.HasCrossControllerTriggersConfirmation = false;
                        break;

                    case CrossControllerConfirmationType.Procedures:
                        userPrefs.HasCrossControllerProceduresConfirmation = false;
                        break;

                    case CrossControllerConfirmationType.ActionGroups:
                        userPrefs.HasCrossControllerActionGroupsConfirmation = false;
                        break;

                    case CrossControllerConfirmationType.Actions:
                        userPrefs.HasCrossControllerActionsConfirmation = false;
                        break;

                    // A value outside the four members changes no preference.
                    default:
                        break;
                }
            }
        }
    }
}
