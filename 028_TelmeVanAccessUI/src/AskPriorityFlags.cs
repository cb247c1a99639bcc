using System;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The acknowledge and clear options of an alarm priority, as its PriorityFlags bits hold them
    /// (AlarmAckPriority's FLAG_ constants); named as the lookup table's strings name them.
    /// </summary>
    [Flags]
    public enum AskPriorityFlags
    {
        Allow_One_Step_Acknowledge = 1,
        Allow_One_Step_Clear = 2,
        Require_Notes = 4,
        Require_Username_And_Password_To_Acknowledge = 8,
        Require_Username_And_Password_To_Clear = 16,
        Allow_Acknowledge_All = 32,
        Allow_Clear_All = 64
    }
}
