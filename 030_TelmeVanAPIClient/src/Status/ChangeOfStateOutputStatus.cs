/*
 * Decodes an output point's status word into the four base-class states, using the same layout as
 * the input decoder but reading only active, inactive, offline and not attached.
 */
namespace TelmeVan.APIClient.Status;

using System;

public sealed class ChangeOfStateOutputStatus : ChangeOfStateStatusBase
{
    internal ChangeOfStateOutputStatus(short status)
    {
        var statusVal = Convert.ToInt32(status);
        var maskedState = Convert.ToInt32(ChangeStatuses.SupervisoryFault) & statusVal;

        // State codes 2 to 7 leave both IsActive and IsInactive false; for example 0x0009 gives
        // active and offline.
        this.IsActive = Convert.ToInt32(ChangeStatuses.Active) == maskedState;
        this.IsInactive = Convert.ToInt32(ChangeStatuses.Inactive) == maskedState;
        this.IsOffline = Convert.ToInt32(ChangeStatuses.Offline) == (Convert.ToInt32(ChangeStatuses.Offline) & statusVal);
        this.IsDisconnected = Convert.ToInt32(ChangeStatuses.NotAttached) == (Convert.ToInt32(ChangeStatuses.NotAttached) & statusVal);
    }
}
