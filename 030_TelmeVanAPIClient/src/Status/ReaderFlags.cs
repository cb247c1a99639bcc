namespace TelmeVan.APIClient.Status;

/// <summary>
/// The reader flags word of a door or elevator status, kept as it was sent.
/// </summary>
public sealed class ReaderFlags
{
    public short Value
    {
        get;
        private set;
    }

    internal ReaderFlags(short flags)
    {
        this.Value = flags;
    }
}
