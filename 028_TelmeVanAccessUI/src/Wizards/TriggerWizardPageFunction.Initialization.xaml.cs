/*
 * Attaches the trigger wizard page's event handlers once WPF has built the page from its markup,
 * so every named control is set before any handler is hooked. The page returns a Trigger to its
 * caller, and the work after setup runs in the handlers wired here.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Navigation;
using TelmeVan.AccessUI.Objects.Global;
using Trigger = TelmeVan.AccessUI.Objects.Global.Trigger;

namespace TelmeVan.AccessUI.Wizards
{
    public partial class TriggerWizardPageFunction : PageFunction<Trigger>
    {
        #region Layout Events

        /// <summary>
        /// Hooks the page's controls to their handlers once the layout has been built.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnInitialized(EventArgs e)
        {
            // The base call raises the Initialized event, so other listeners see it before these
            // handlers are attached.
            base.OnInitialized(e);

            // Loaded fires later, once the page is in the visual tree, and can be raised again on
            // a later load, unlike Initialized.
            Loaded += new RoutedEventHandler(TriggerWizardPageFunction_Loaded);

            _buttonAddTimeZone.Click += new RoutedEventHandler(_buttonAddTimeZone_Click);
            _buttonEditTimeZone.Click += new RoutedEventHandler(_buttonEditTimeZone_Click);

            _comboBoxSourceTypes.SelectionChanged += new SelectionChangedEventHandler(_comboBoxSourceTypes_SelectionChanged);
            _comboBoxSourceId.SelectionChanged += new SelectionChangedEventHandler(_comboBoxSourceId_SelectionChanged);

            _radioButtonAutomaticMode.Checked += new RoutedEventHandler(_radioButtonAutomaticMode_Checked);
            _radioButtonOverrideMode.Checked += new RoutedEventHandler(_radioButtonOverrideMode_Checked);

            // Check boxes in the controller list's item template
            _listViewControllers.AddHandler(ToggleButton.UncheckedEvent, new RoutedEventHandler(CheckBox_Unchecked));
            // The Checked and Unchecked routed events bubble up from each row's check box, so one
            // handler on the list serves every row, including rows created after this point.
            _listViewControllers.AddHandler(ToggleButton.CheckedEvent, new RoutedEventHandler(CheckBox_Checked));

            _buttonAdvancedPointSelection.Click += new RoutedEventHandler(_buttonAdvancedPointSelection_Click);

            _comboBoxTransactionType.SelectionChanged += new SelectionChangedEventHandler(_comboBoxTransactionType_SelectionChanged);

            // Key and mouse releases are both handled, so a change made with either input reaches
            // the list's handlers.
            _listViewTransactionCodes.KeyUp += new KeyEventHandler(_listViewTransactionCodes_KeyUp);
            _listViewTransactionCodes.AddHandler(Mouse.MouseUpEvent, new MouseButtonEventHandler(_listViewTransactionCodes_MouseUp));

            // Check boxes in the transaction code list's item template
            _listViewTransactionCodes.AddHandler(ToggleButton.CheckedEvent, new RoutedEventHandler(_listViewTransactionCodes_Checked));
            _listViewTransactionCodes.AddHandler(ToggleButton.UncheckedEvent, new RoutedEventHandler(_listViewTransactionCodes_UnChecked));

            _checkBoxEnableUserLevel.Checked += new RoutedEventHandler(_checkBoxEnableUserLevel_Checked);
            // Both transitions are subscribed, so the handlers see the box being turned on and
            // off.
            _checkBoxEnableUserLevel.Unchecked += new RoutedEventHandler(_checkBoxEnableUserLevel_Unchecked);

            _buttonCancel.Click += new RoutedEventHandler(_buttonCancel_Click);
            _buttonNext.Click += new RoutedEventHandler(_buttonNext_Click);
        }

        #endregion
    }
}
