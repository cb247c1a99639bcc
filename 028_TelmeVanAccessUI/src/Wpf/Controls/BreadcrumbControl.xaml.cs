/*
 * Shows a breadcrumb of trigger, procedure, action group and action labels for the stages set in a
 * TriggerStartingPosition flag value, with separators that appear between a shown stage and a
 * later shown one. Update is the only entry point. It hides the whole bar when every flag in
 * allPositions is also in currentPosition, and otherwise sets the visibility of each label and
 * separator separately.
 */
using TelmeVan.AccessUI.Wpf.ViewModels;
using System;
using System.Windows.Controls;

namespace TelmeVan.AccessUI.Wpf.Controls
{
    /// <summary>
    /// Interaction logic for BreadcrumbControl.xaml
    /// </summary>
    public partial class BreadcrumbControl : UserControl
    {
        public BreadcrumbControl()
        {
            InitializeComponent();
        }

        public void Update(TriggerStartingPosition allPositions, TriggerStartingPosition currentPosition)
        {
            // OR-ing adds nothing to currentPosition only when allPositions is a subset of it; for
            // example, all = Trigger with current = Trigger | Procedure hides the bar, while all =
            // Trigger | Action with current = Trigger keeps it. currentPosition plays no other
            // role.
            if ((allPositions | currentPosition) == currentPosition)
            {
                _gridBreadcrumb.Visibility = System.Windows.Visibility.Collapsed;
                return;
            }

            if (allPositions == TriggerStartingPosition.None)
            {
                _gridBreadcrumb.Visibility = System.Windows.Visibility.Collapsed;
                return;
            }

            Boolean anyPreceedingTrigger = false;
            Boolean anyPreceedingProcedure = false;
            Boolean anyPreceedingActionGroup = false;
            Boolean anyPreceedingAction = false;

            // Each label shows exactly when its flag is set in allPositions; the booleans recorded
            // here drive the separators below.
            if ((allPositions & TriggerStartingPosition.Trigger) == TriggerStartingPosition.Trigger)
            {
                _labelTrigger.Visibility = System.Windows.Visibility.Visible;
                anyPreceedingTrigger = true;
            }
            else
            {
                _labelTrigger.Visibility = System.Windows.Visibility.Collapsed;
            }

            if ((allPositions & TriggerStartingPosition.Procedure) == TriggerStartingPosition.Procedure)
            {
                _labelProcedure.Visibility = System.Windows.Visibility.Visible;
                anyPreceedingProcedure = true;
            }
            else
            {
                _labelProcedure.Visibility = System.Windows.Visibility.Collapsed;

            }

            if ((allPositions & TriggerStartingPosition.ActionGroup) == TriggerStartingPosition.ActionGroup)
            {
                _labelActionGroup.Visibility = System.Windows.Visibility.Visible;
                anyPreceedingActionGroup = true;
            }
            else
            {
                _labelActionGroup.Visibility = System.Windows.Visibility.Collapsed;
            }

            if ((allPositions & TriggerStartingPosition.Action) == TriggerStartingPosition.Action)
            {
                _labelAction.Visibility = System.Windows.Visibility.Visible;
                anyPreceedingAction = true;
            }
            else
            {
                _labelAction.Visibility = System.Windows.Visibility.Collapsed;
            }

            // The trigger separator shows when a trigger and any later stage are present; for
            // example, Trigger | Action shows only this separator.
            if ((anyPreceedingTrigger) && (anyPreceedingProcedure || anyPreceedingActionGroup || anyPreceedingAction))
            {
                _labelTriggerProcedureSeparator.Visibility = System.Windows.Visibility.Visible;
            }
            else
            {
                _labelTriggerProcedureSeparator.Visibility = System.Windows.Visibility.Collapsed;
            }


             // Needs a procedure plus an action group or action, so Trigger | ActionGroup leaves
             // this separator hidden.
             if ((anyPreceedingProcedure) && (anyPreceedingActionGroup || anyPreceedingAction))
            {
                _labelProcedureActionGroupSeparator.Visibility = System.Windows.Visibility.Visible;
            }
            else
            {
                _labelProcedureActionGroupSeparator.Visibility = System.Windows.Visibility.Collapsed;
            }

            // Shows only when both the action group and action flags are set.
            if ((anyPreceedingActionGroup) && (anyPreceedingAction))
            {
                _labelActionGroupActionSeparator.Visibility = System.Windows.Visibility.Visible;
            }
            else
            {
                _labelActionGroupActionSeparator.Visibility = System.Windows.Visibility.Collapsed;
            }
        }
    }
}
