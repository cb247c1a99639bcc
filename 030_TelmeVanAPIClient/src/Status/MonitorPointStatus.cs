/*
 * Pairs a monitor point's identity with its status word, decoded by the input change-of-state
 * decoder.
 */
namespace TelmeVan.APIClient.Status;

public sealed class MonitorPointStatus : StatusBase
{
    public ChangeOfStateInputStatus Status
    {
        get;
        private set;
    }

    internal MonitorPointStatus(short id, short namespaceId, short status)
        : base(id, namespaceId)
    {
        this.Status = new ChangeOfStateInputStatus(status);
    }
}
