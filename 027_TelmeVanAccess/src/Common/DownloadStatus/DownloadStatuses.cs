namespace TelmeVan.Access.Common.DownloadStatus
{
    /// <summary>
    /// The state of a controller download that the access system manager reports to the client
    /// session that asked for it (as the int of BunchCommandsEvent.DownloadStatus).
    /// </summary>
    public enum DownloadStatuses
    {
        Waiting = 0,
        InProcess = 1,
        Success = 2,
        Failed = 3,
        Cancalled = 4
    }
}
