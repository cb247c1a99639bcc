/*
 * Lets a user pick an action type for one plugin, edit that action's configuration, and run it.
 * Loading the window fills the action-type combo box from the system database, and selecting a
 * type puts the plugin manager's configuration control into a grid. Clicking Execute validates
 * first, then finds the matching plugin action and runs it by its execution type: through the
 * transaction service, as a local client window, or both. A message box reports the outcome. The
 * transaction client is created and connected lazily on first use and then reused.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Clients;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.Extensions;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Objects;
using TelmeVan.PluginManager.Enumerations;
using TelmeVan.Premisys;
using TelmeVan.Services;
using Ionic.Zip;
using static TelmeVan.Access.Common.ResUI;
using FileInfo = System.IO.FileInfo;

namespace TelmeVan.AccessUI.Wpf
{
    using PluginManager = TelmeVan.PluginManager.PluginManager;

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Usage", "PC003:Native object identifier(s) appear to be hard coded into the code. This makes the application language-specific and difficult to maintain/update. Use a resource file for these literals and reference them via an enumeration or unit-level constant.", Justification = "<Pending>")]
    public partial class PluginActionWindow : Window
    {
        /// <summary>
        /// Supplied by the constructor. Its Link.UiId, NameSpaceID, Node_ID and Configuration drive
        /// every lookup and execution below.
        /// </summary>
        private Plugin _plugin;

        /// <summary>
        /// Filled in PluginActionWindow_Loaded and bound as the combo box's item source.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Identifiers", "PC004:Identifier spelled in non-English language", Justification = "<Pending>")]
        private IList<ActionTypeWrapper> _listActionType;

        /// <summary>
        /// Lazily builds the service client and connects it whenever IsConnectRequired reports
        /// true. Any exception is traced and passed to the application handler, not rethrown. The
        /// caller may therefore get an unconnected client, or null if construction itself threw.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Usage", "PC001:This class satisfies 2 or more of the CA problems criteria. It may have too many direct links to other types and classes or it may be too large and complex. Consider using more specialized objects or refactoring the class by encapsulating parts of it into smaller or less interconnected classes.110")]
        [System.ComponentModel.Localizable(false)]
        private TransactionHandlingClient TransactionClient
        {
            get
            {
                try
                {
                    if (_transactionHandlingClient == null)
                    {
                        _transactionHandlingClient = new TransactionHandlingClient();
                    }
                    if (((ServicesClientBase)_transactionHandlingClient).IsConnectRequired)
                    {
                        ((ServicesClientBase)_transactionHandlingClient).Connect(false);
                    }
                }
                catch (Exception ex)
                {
                    //// Continue loading the form (requested)
                    ex.WriteToTrace();
                    AppContext.One.ExHandler.Handle(ex);
                }
                return _transactionHandlingClient;
            }
        }

        /// <summary>
        /// Backing field for TransactionClient; it is kept for the life of the window.
        /// </summary>
        private TransactionHandlingClient _transactionHandlingClient;

        public PluginActionWindow(Plugin plugin)
        {
            InitializeComponent();
            _plugin = plugin;
        }

        /// <summary>
        /// Needs a selected ActionTypeWrapper. The plugin manager then checks that action type's
        /// configuration control for this plugin's UiId. Either failure shows its own error box and
        /// returns false.
        /// </summary>
        private bool IsValid()
        {
            bool isValid = true;
            if (_comboBoxActionTypes.SelectedItem != null && _comboBoxActionTypes.SelectedItem is ActionTypeWrapper)
            {
                var actionType = (ActionTypeWrapper)_comboBoxActionTypes.SelectedItem;
                var actionTypeID = actionType.Id;
                string errorMessage = string.Empty;
                // isValid starts as true, so after this line it equals the manager's answer.
                isValid &= PluginManager.Instance.IsActionControlConfigurationValid(actionTypeID, _plugin.Link.UiId, ref errorMessage);
                if (isValid == false)
                {
                    MessageBox.Show(ResUI.The_action_configuration_is_invalid_,ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Error);
                }
            }
            else
            {
                isValid = false;
                MessageBox.Show(ResUI.No_action_type_is_selected___An_action_type_must_be_selected_, ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Error);
            }

            return isValid;
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Usage", "PC001:This class satisfies 2 or more of the CA problems criteria. It may have too many direct links to other types and classes or it may be too large and complex. Consider using more specialized objects or refactoring the class by encapsulating parts of it into smaller or less interconnected classes.110")]
        [System.ComponentModel.Localizable(false)]
        private void PluginActionWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // Reads the title through the plugin manager by UiId, not from _plugin.Name, which
            // goes into the name box.
            Title = PluginManager.Instance.GetPluginNameForUiId(_plugin.Link.UiId);
            _textBoxName.Text = _plugin.Name;
            _textBoxDescription.Text = _plugin.Description;

            // Only action types of the plugin's namespace are loaded, through a new data context
            // built from the system database connection string.
            _listActionType = ActionTypeWrapper.LoadActionTypes(new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr), _plugin.NameSpaceID);
            _comboBoxActionTypes.ItemsSource = _listActionType;
            _comboBoxActionTypes.DisplayMemberPath = "Name";
            _comboBoxActionTypes.SelectedValuePath = "Index";
            // Selecting the first item raises SelectionChanged. That builds the configuration
            // control for the first action type when the window opens.
            _comboBoxActionTypes.SelectedIndex = 0;
        }

        private void _buttonExecuteAction_Click(object sender, RoutedEventArgs e)
        {
            short actionId;
            if (IsValid())
            {
                try
                {
                    // Stops repeated clicks while the action runs. The finally block turns the
                    // button back on even if execution throws.
                    _buttonExecuteAction.IsEnabled = false;

                    // Stays empty unless the ServerClient branch returns text. Empty is reported
                    // as success.
                    string result = string.Empty;
                    var actionType = (ActionTypeWrapper)_comboBoxActionTypes.SelectedItem;
                    actionId = actionType.Id;
                    var configuration = _plugin.Configuration;
                    // Reads the stored action configuration for this action ID within the plugin's
                    // namespace.
                    var actionConfiguration = PluginManager.Instance.ReadActionConfiguration(actionId, _plugin.NameSpaceID);
                    // The service call takes strings, so both configurations are converted here. A
                    // null configuration is passed on as null.
                    var configurationString = configuration == null ? null : configuration.ToString();
                    var actionConfigurationString = actionConfiguration == null ? null : actionConfiguration.ToString();
                    // An action must match the ID and target the plugin's namespace. The two
                    // recording actions are excluded by name, and only the first match is used.
                    var actions = PluginManager.Instance.Actions.Where(pluginAction => pluginAction.ActionId == actionId && pluginAction.TargetNamespaceIds.Keys.Contains(_plugin.NameSpaceID) && pluginAction.Name != "Start Recording" && pluginAction.Name != "Stop Recording");
                    var pluginAction = actions.FirstOrDefault();
                    // When nothing matches, nothing runs and result stays empty, so the success
                    // box is shown.
                    if (pluginAction != null)
                    {
                        if (pluginAction.ExecutionType == PluginActionExecutionType.ServerClient)
                        {
                            // The server's returned text becomes result and is shown as the error
                            // message when not empty.
                            result = TransactionClient.ExecutePluginAction(_plugin.NameSpaceID, _plugin.Node_ID, configurationString, actionId, actionConfigurationString);
                        }
                        else if (pluginAction.ExecutionType == PluginActionExecutionType.ClientOnly)
                        {
                            // The client-only path passes the configuration objects themselves,
                            // not their strings.
                            PluginWindowManager.Instance.ShowClientActionWindow(actionId, _plugin.NameSpaceID, _plugin.Node_ID, configuration, actionConfiguration);
                        }
                        else if (pluginAction.ExecutionType == PluginActionExecutionType.ServerAndClient)
                        {
                            // The server's return value is not kept here. Only the ServerClient
                            // branch can lead to the error box.
                            TransactionClient.ExecutePluginAction(_plugin.NameSpaceID, _plugin.Node_ID, configurationString, actionId, actionConfigurationString);
                            PluginWindowManager.Instance.ShowClientActionWindow(actionId, _plugin.NameSpaceID, _plugin.Node_ID, configuration, actionConfiguration);
                        }
                    }

                    // Any non-empty text from the server is treated as an error.
                    if (result != string.Empty)
                    {
                        MessageBox.Show(result, ResUI.Execute_Action_Error, MessageBoxButton.OK, MessageBoxImage.Error);
                    }
                    else
                    {
                        MessageBox.Show(ResUI.Action_executed_successfully_, ResUI.Action_Sent, MessageBoxButton.OK, MessageBoxImage.Information);
                    }
                }
                finally
                {
                    _buttonExecuteAction.IsEnabled = true;
                }

            }
        }

        /// <summary>
        /// Rebuilds the configuration panel for the chosen type. The grid is cleared first, so a
        /// null control leaves it empty. A selection that is not an ActionTypeWrapper leaves the
        /// previous control in place.
        /// </summary>
        private void _comboBoxActionTypes_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            if (_comboBoxActionTypes.SelectedItem != null && _comboBoxActionTypes.SelectedItem is ActionTypeWrapper)
            {
                var actionType = (ActionTypeWrapper)_comboBoxActionTypes.SelectedItem;
                var actionTypeID = actionType.Id;
                // The plugin's current configuration goes in as the fourth argument; the third is
                // passed as null.
                var actionControl = PluginManager.Instance.GetActionConfigurationControl(actionTypeID, _plugin.Link.UiId, null, _plugin.Configuration);
                _gridPluginActionConfiguration.Children.Clear();
                if (actionControl != null)
                {
                    _gridPluginActionConfiguration.Children.Add(actionControl);
                }
            }
        }

        private void _buttonOk_Click(object sender, RoutedEventArgs e)
        {
            // This local shadows the window's DialogResult property and only holds the value
            // assigned below.
            Nullable<bool> DialogResult = true;

            // GetWindow on a Window returns that window itself. Setting DialogResult is valid only
            // when the window was opened with ShowDialog.
            Window.GetWindow(this).DialogResult = DialogResult;
            Window.GetWindow(this).Close();
        }
    }
}
