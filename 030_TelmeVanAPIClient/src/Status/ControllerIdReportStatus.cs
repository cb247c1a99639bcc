/*
 * Builds a controller identification report from three parallel lists of shorts, ints and strings.
 * Each list is read by its own cursor in a fixed interleaved order, and the constructor is the
 * only place values are set. Moving any read shifts every later value taken from the same list.
 */
namespace TelmeVan.APIClient.Status;

using System;
using System.Collections.Generic;
using TelmeVan.API.Objects;

public sealed class ControllerIdReportStatus : StatusBase
{
    public short DeviceId
    {
        get;
        private set;
    }

    public DeviceVersionType DeviceVersion
    {
        get;
        private set;
    }

    public short SoftwareRevisionMajor
    {
        get;
        private set;
    }

    public short SoftwareRevisionMinor
    {
        get;
        private set;
    }

    public int SerialNumber
    {
        get;
        private set;
    }

    public int RamSize
    {
        get;
        private set;
    }

    public int RamFreeSpace
    {
        get;
        private set;
    }

    public DateTime ControllerClock
    {
        get;
        private set;
    }

    public DateTime LocalClock
    {
        get;
        private set;
    }

    public int CardDatabaseSize
    {
        get;
        private set;
    }

    public int CardCount
    {
        get;
        private set;
    }

    public byte DipSwitchPowerup
    {
        get;
        private set;
    }

    public byte DipSwitchCurrent
    {
        get;
        private set;
    }

    public short ReportedControllerId
    {
        get;
        private set;
    }

    public FirmwareAdvisoryType FirmwareAdvisory
    {
        get;
        private set;
    }

    public short ControllerInput1State
    {
        get;
        private set;
    }

    public short ControllerInput2State
    {
        get;
        private set;
    }

    private bool IsReportReliable
    {
        get;
        set;
    }

    private int AssetDatabaseSize
    {
        get;
        set;
    }

    private int AssetCount
    {
        get;
        set;
    }

    private int Biometric1DatabaseSize
    {
        get;
        set;
    }

    private int Biometric1Count
    {
        get;
        set;
    }

    private int Biometric2DatabaseSize
    {
        get;
        set;
    }

    private int Biometric2Count
    {
        get;
        set;
    }

    /// <summary>
    /// The lists must hold at least ten shorts, eleven ints and two strings, in the order read
    /// below; fewer entries throw ArgumentOutOfRangeException.
    /// </summary>
    internal ControllerIdReportStatus(short id, short namespaceId, List<short> shortStatusAttributes,
        List<int> intStatusAttributes, bool reportIsReliable, List<string> stringStatusAttributes) :
        base(id, namespaceId)
    {
        // The three cursors advance independently, so a read from one list does not move the
        // others.
        var shortIndex = 0;
        var intIndex = 0;
        var stringIndex = 0;

        this.DeviceId = shortStatusAttributes[shortIndex++];
        // The cast accepts any short, including numbers that match no named DeviceVersionType
        // member.
        this.DeviceVersion = (DeviceVersionType)shortStatusAttributes[shortIndex++];
        this.SoftwareRevisionMajor = shortStatusAttributes[shortIndex++];
        this.SoftwareRevisionMinor = shortStatusAttributes[shortIndex++];

        this.SerialNumber = intStatusAttributes[intIndex++];
        this.RamSize = intStatusAttributes[intIndex++];
        this.RamFreeSpace = intStatusAttributes[intIndex++];
        // Convert.ToDateTime parses with the current culture, so the same text can parse
        // differently under another culture, and an unparsable string throws FormatException.
        this.ControllerClock = Convert.ToDateTime(stringStatusAttributes[stringIndex++]);
        this.LocalClock = Convert.ToDateTime(stringStatusAttributes[stringIndex++]);
        this.CardDatabaseSize = intStatusAttributes[intIndex++];
        this.CardCount = intStatusAttributes[intIndex++];
        // In an unchecked context the cast keeps only the low eight bits, so a value of 0x0105
        // becomes 5.
        this.DipSwitchPowerup = (byte)shortStatusAttributes[shortIndex++];
        this.DipSwitchCurrent = (byte)shortStatusAttributes[shortIndex++];
        this.ReportedControllerId = shortStatusAttributes[shortIndex++];
        this.FirmwareAdvisory = (FirmwareAdvisoryType)shortStatusAttributes[shortIndex++];
        this.ControllerInput1State = shortStatusAttributes[shortIndex++];
        this.ControllerInput2State = shortStatusAttributes[shortIndex++];
        // The asset and biometric values continue the int cursor from CardCount, after the
        // short-based input states have been read.
        this.AssetDatabaseSize = intStatusAttributes[intIndex++];
        this.AssetCount = intStatusAttributes[intIndex++];
        this.Biometric1DatabaseSize = intStatusAttributes[intIndex++];
        this.Biometric1Count = intStatusAttributes[intIndex++];
        this.Biometric2DatabaseSize = intStatusAttributes[intIndex++];
        this.Biometric2Count = intStatusAttributes[intIndex++];

        // reportIsReliable is stored exactly as passed and is not derived from the lists.
        this.IsReportReliable = reportIsReliable;
    }
}
