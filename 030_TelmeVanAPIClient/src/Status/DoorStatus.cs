/*
 * Decodes a door's reader status from nine positional shorts and one string. It sets the reader
 * properties inherited from ReaderBaseStatus and also the door-only statuses for the point, the
 * access point and the Rex0 and Rex1 inputs.
 */
namespace TelmeVan.APIClient.Status;

using System.Collections.Generic;
using TelmeVan.API.Objects;

public sealed class DoorStatus : ReaderBaseStatus
{
    public ChangeOfStateInputStatus PointStatus
    {
        get;
        private set;
    }

    public AccessPointStatus AccessStatus
    {
        get;
        private set;
    }

    public ChangeOfStateInputStatus Rex0Status
    {
        get;
        private set;
    }

    public ChangeOfStateInputStatus Rex1Status
    {
        get;
        private set;
    }

    internal DoorStatus(short id, short namespaceId, List<short> statusList, List<string> stringStatuses)
        : base(id, namespaceId)
    {
        // statusList needs at least nine entries: index 0 is the mode, 1 to 6 feed the
        // sub-decoders, 7 the flags and 8 the alternate reader; stringStatuses needs one entry.
        this.Mode = (ReaderModeType)statusList[0];
        this.ReaderStatus = new ChangeOfStateInputStatus(statusList[1]);
        this.StrikeStatus = new ChangeOfStateOutputStatus(statusList[2]);
        this.PointStatus = new ChangeOfStateInputStatus(statusList[3]);
        // Index 4 goes to the access point decoder instead of the change-of-state decoder, so its
        // bits are read as access flags rather than as a state code.
        this.AccessStatus = new AccessPointStatus(statusList[4]);
        this.Rex0Status = new ChangeOfStateInputStatus(statusList[5]);
        this.Rex1Status = new ChangeOfStateInputStatus(statusList[6]);
        this.LedMode = stringStatuses[0];
        this.Flags = new ReaderFlags(statusList[7]);
        this.AltReaderStatus = new ChangeOfStateInputStatus(statusList[8]);
    }
}
