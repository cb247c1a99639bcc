/*
 * Pairs a control point's identity with its status word, decoded into the output change-of-state
 * properties.
 */
namespace TelmeVan.APIClient.Status;

public sealed class ControlPointStatus : StatusBase
{
    public ChangeOfStateOutputStatus Status
    {
        get;
        private set;
    }

    internal ControlPointStatus(short id, short namespaceId, short status)
        : base(id, namespaceId)
    {
        this.Status = new ChangeOfStateOutputStatus(status);
    }
}
