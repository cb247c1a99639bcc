namespace TelmeVan.APIClient.Status;

/// <summary>
/// What doors and elevators share: the reader mode, the reader, strike and alternate reader
/// points, the LED mode and the reader flags.
/// </summary>
public abstract class ReaderBaseStatus : StatusBase
{
    public ReaderModeType Mode
    {
        get;
        protected set;
    }

    public ChangeOfStateInputStatus ReaderStatus
    {
        get;
        protected set;
    }

    public ChangeOfStateOutputStatus StrikeStatus
    {
        get;
        protected set;
    }

    public string LedMode
    {
        get;
        protected set;
    }

    public ReaderFlags Flags
    {
        get;
        protected set;
    }

    public ChangeOfStateInputStatus AltReaderStatus
    {
        get;
        protected set;
    }

    internal ReaderBaseStatus(short id, short namespaceId)
        : base(id, namespaceId)
    {
    }
}
