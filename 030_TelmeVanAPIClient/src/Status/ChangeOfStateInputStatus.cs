/*
 * Decodes an input point's status word. The low three bits hold one state code out of eight and
 * are compared for equality, while the higher bits are separate flags tested one at a time. The
 * base class supplies the shared Active, Inactive, Offline and Disconnected properties, which this
 * constructor also sets.
 */
namespace TelmeVan.APIClient.Status;

using System;

public sealed class ChangeOfStateInputStatus : ChangeOfStateStatusBase
{
    public bool IsGroundFault
    {
        get;
        private set;
    }

    public bool IsShortClosed
    {
        get;
        private set;
    }

    public bool IsOpenCircuit
    {
        get;
        private set;
    }

    public bool IsForeignVoltage
    {
        get;
        private set;
    }

    public bool IsNonSettlingError
    {
        get;
        private set;
    }

    public bool IsSupervisory
    {
        get;
        private set;
    }

    public bool IsMasked
    {
        get;
        private set;
    }

    public bool IsEntryExitDelay
    {
        get;
        private set;
    }

    public bool IsEntryDelay
    {
        get;
        private set;
    }

    internal ChangeOfStateInputStatus(short status)
    {
        var statusVal = Convert.ToInt32(status);
        // Masking with 0x0007 keeps only the state code, a value from 0 to 7, so exactly one of
        // the eight state properties below is true for any word.
        var maskedState = Convert.ToInt32(ChangeStatuses.SupervisoryFault) & statusVal;

        this.IsActive = Convert.ToInt32(ChangeStatuses.Active) == maskedState;
        this.IsInactive = Convert.ToInt32(ChangeStatuses.Inactive) == maskedState;
        this.IsGroundFault = Convert.ToInt32(ChangeStatuses.GroundFault) == maskedState;
        this.IsShortClosed = Convert.ToInt32(ChangeStatuses.Short) == maskedState;
        this.IsOpenCircuit = Convert.ToInt32(ChangeStatuses.OpenCircuit) == maskedState;
        this.IsForeignVoltage = Convert.ToInt32(ChangeStatuses.ForeignVoltage) == maskedState;
        this.IsNonSettlingError = Convert.ToInt32(ChangeStatuses.NonSettlingError) == maskedState;
        this.IsSupervisory = Convert.ToInt32(ChangeStatuses.SupervisoryFault) == maskedState;
        // Flag bits are tested apart from the state code; for status 0x0013 the code is 3, so
        // IsShortClosed and IsMasked are true while IsActive is false.
        this.IsOffline = Convert.ToInt32(ChangeStatuses.Offline) == (Convert.ToInt32(ChangeStatuses.Offline) & statusVal);
        this.IsMasked = Convert.ToInt32(ChangeStatuses.Mask) == (Convert.ToInt32(ChangeStatuses.Mask) & statusVal);
        this.IsEntryExitDelay = Convert.ToInt32(ChangeStatuses.EntryExitDelay) == (Convert.ToInt32(ChangeStatuses.EntryExitDelay) & statusVal);
        this.IsEntryDelay = Convert.ToInt32(ChangeStatuses.EntryDelay) == (Convert.ToInt32(ChangeStatuses.EntryDelay) & statusVal);
        this.IsDisconnected = Convert.ToInt32(ChangeStatuses.NotAttached) == (Convert.ToInt32(ChangeStatuses.NotAttached) & statusVal);
    }
}
