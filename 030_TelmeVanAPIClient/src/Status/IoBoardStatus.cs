/*
 * Decodes an I/O board's status from a positional short list and a two-entry int list. Nine fixed
 * shorts come first, followed by three variable-length sections of number/status pairs. The input,
 * output and reader counts set the section lengths, and eleven extended fields close the list. A
 * running index carries the end of each section into the next.
 */
namespace TelmeVan.APIClient.Status;

using System;
using System.Collections.Generic;
using TelmeVan.API.Objects;

public sealed class IoBoardStatus : StatusBase
{
    public short CommStatus
    {
        get;
        private set;
    }

    public short PortDriver
    {
        get;
        private set;
    }

    public int CommRetrys
    {
        get;
        private set;
    }

    public ChangeOfStateInputStatus CabinetTamperStatus
    {
        get;
        private set;
    }

    public ChangeOfStateInputStatus PowerMonitorStatus
    {
        get;
        private set;
    }

    public IoModelType IoModel
    {
        get;
        private set;
    }

    public short FirmwareRevision
    {
        get;
        private set;
    }

    public int SerialNumber
    {
        get;
        private set;
    }

    public short NumberOfInputs
    {
        get;
        private set;
    }
    public short NumberOfOutputs
    {
        get;
        private set;
    }
    public short NumberOfReaders
    {
        get;
        private set;
    }

    public Dictionary<short, ChangeOfStateInputStatus> InputPointStatusList
    {
        get;
        private set;
    }

    public Dictionary<short, ChangeOfStateOutputStatus> OutputPointStatusList
    {
        get;
        private set;
    }

    public Dictionary<short, ChangeOfStateInputStatus> ReaderTamperStatusList
    {
        get;
        private set;
    }

    public short ExtendedInfoValid
    {
        get;
        private set;
    }

    public short HardwareId
    {
        get;
        private set;
    }

    public short HardwareRevision
    {
        get;
        private set;
    }

    public short ProductId
    {
        get;
        private set;
    }

    public short ProductVersion
    {
        get;
        private set;
    }

    public short FirmwareBoot
    {
        get;
        private set;
    }

    public short FirmwareLoader
    {
        get;
        private set;
    }

    public short FirmwareApplication
    {
        get;
        private set;
    }

    public short OemCode
    {
        get;
        private set;
    }

    public short EncryptionConfig
    {
        get;
        private set;
    }

    public short EncryptionKeyStatus
    {
        get;
        private set;
    }

    /// <summary>
    /// With 2 inputs, 1 output and 0 readers, the inputs take indices 9 to 12, the output 13 to 14
    /// and the extended fields 15 to 25, so 26 shorts are needed; a shorter list throws
    /// ArgumentOutOfRangeException.
    /// </summary>
    internal IoBoardStatus(short id, short namespaceId, List<short> shortStatusAttributes,
        List<int> intStatusAttributes) : base(id, namespaceId)
    {
        // intStatusAttributes needs two entries: retry count first, serial number second.
        this.CommRetrys = intStatusAttributes[0];
        this.SerialNumber = intStatusAttributes[1];
        this.CommStatus = shortStatusAttributes[0];
        this.PortDriver = shortStatusAttributes[1];
        // The tamper and power monitor words are decoded as inputs, so their low three bits give a
        // single state code.
        this.CabinetTamperStatus = new ChangeOfStateInputStatus(shortStatusAttributes[2]);
        this.PowerMonitorStatus = new ChangeOfStateInputStatus(shortStatusAttributes[3]);
        this.IoModel = (IoModelType)shortStatusAttributes[4];
        this.FirmwareRevision = shortStatusAttributes[5];
        this.NumberOfInputs = shortStatusAttributes[6];
        this.NumberOfOutputs = shortStatusAttributes[7];
        this.NumberOfReaders = shortStatusAttributes[8];
        this.InputPointStatusList = new Dictionary<short, ChangeOfStateInputStatus>();
        this.OutputPointStatusList = new Dictionary<short, ChangeOfStateOutputStatus>();
        this.ReaderTamperStatusList = new Dictionary<short, ChangeOfStateInputStatus>();

        // Index of the first pair, just past the nine fixed entries at 0 to 8.
        var staticStatusesEndIndex = (short)9;

        // The loop header and the ++i in the body each advance i once, so each pass consumes one
        // pair: the point number as key, then its status word. A count of zero or below skips the
        // loop.
        for (var i = staticStatusesEndIndex; i < staticStatusesEndIndex + this.NumberOfInputs * 2; i++)
        {
            // Dictionary.Add throws ArgumentException if two pairs carry the same point number.
            this.InputPointStatusList.Add(shortStatusAttributes[i],
                new ChangeOfStateInputStatus(shortStatusAttributes[++i]));
        }

        // Convert.ToInt16 throws OverflowException if the next start index exceeds 32767.
        staticStatusesEndIndex = Convert.ToInt16(staticStatusesEndIndex + (this.NumberOfInputs * 2));

        for (var i = staticStatusesEndIndex; i < staticStatusesEndIndex + this.NumberOfOutputs * 2; i++)
        {
            this.OutputPointStatusList.Add(shortStatusAttributes[i],
                new ChangeOfStateOutputStatus(shortStatusAttributes[++i]));
        }

        staticStatusesEndIndex = Convert.ToInt16(staticStatusesEndIndex + (this.NumberOfOutputs * 2));

        for (var i = staticStatusesEndIndex; i < staticStatusesEndIndex + this.NumberOfReaders * 2; i++)
        {
            this.ReaderTamperStatusList.Add(shortStatusAttributes[i],
                new ChangeOfStateInputStatus(shortStatusAttributes[++i]));
        }

        staticStatusesEndIndex = Convert.ToInt16(staticStatusesEndIndex + (this.NumberOfReaders * 2));

        // Postfix increments read the eleven extended fields in sequence, starting where the
        // reader section ends.
        this.ExtendedInfoValid = shortStatusAttributes[staticStatusesEndIndex++];
        this.HardwareId = shortStatusAttributes[staticStatusesEndIndex++];
        this.HardwareRevision = shortStatusAttributes[staticStatusesEndIndex++];
        this.ProductId = shortStatusAttributes[staticStatusesEndIndex++];
        this.ProductVersion = shortStatusAttributes[staticStatusesEndIndex++];
        this.FirmwareBoot = shortStatusAttributes[staticStatusesEndIndex++];
        this.FirmwareLoader = shortStatusAttributes[staticStatusesEndIndex++];
        this.FirmwareApplication = shortStatusAttributes[staticStatusesEndIndex++];
        this.OemCode = shortStatusAttributes[staticStatusesEndIndex++];
        this.EncryptionConfig = shortStatusAttributes[staticStatusesEndIndex++];
        this.EncryptionKeyStatus = shortStatusAttributes[staticStatusesEndIndex++];
    }
}
