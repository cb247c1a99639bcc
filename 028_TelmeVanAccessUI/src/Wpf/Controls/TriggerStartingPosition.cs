using System;

namespace TelmeVan.AccessUI.Wpf.Controls
{
    /// <summary>
    /// The steps of the trigger wizard that the breadcrumb shows: the step a wizard page starts at,
    /// combined with the steps before it.
    /// </summary>
    [Flags]
    public enum TriggerStartingPosition
    {
        None = 0,
        Trigger = 1,
        Procedure = 2,
        ActionGroup = 4,
        Action = 8
    }
}
