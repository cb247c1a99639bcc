/*
 * Decodes an elevator reader's status with the same positional layout as a door, reading only the
 * reader-level entries.
 */
namespace TelmeVan.APIClient.Status;

using System.Collections.Generic;
using TelmeVan.API.Objects;

public sealed class ElevatorStatus : ReaderBaseStatus
{
    internal ElevatorStatus(short id, short namespaceId, List<short> shortStatusList, List<string> stringStatuses)
        : base(id, namespaceId)
    {
        // Indices 3 to 6 are skipped but must still exist, so the list needs nine entries.
        this.Mode = (ReaderModeType)shortStatusList[0];
        this.ReaderStatus = new ChangeOfStateInputStatus(shortStatusList[1]);
        this.StrikeStatus = new ChangeOfStateOutputStatus(shortStatusList[2]);
        this.LedMode = stringStatuses[0];
        this.Flags = new ReaderFlags(shortStatusList[7]);
        this.AltReaderStatus = new ChangeOfStateInputStatus(shortStatusList[8]);
    }
}
