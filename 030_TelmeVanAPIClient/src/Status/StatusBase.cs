namespace TelmeVan.APIClient.Status;

/// <summary>
/// Common part of every decoded status: the node it belongs to, by namespace and node id, which
/// the status service's point filter matches on.
/// </summary>
public abstract class StatusBase
{
    public short Id
    {
        get;
        private set;
    }

    public short NamespaceId
    {
        get;
        private set;
    }

    internal StatusBase(short id, short namespaceId)
    {
        this.Id = id;
        this.NamespaceId = namespaceId;
    }
}
