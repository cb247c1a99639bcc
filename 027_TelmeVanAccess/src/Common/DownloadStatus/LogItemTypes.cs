namespace TelmeVan.Access.Common.DownloadStatus
{
    /// <summary>
    /// Enumeration of the possible types of LogItem
    /// </summary>
    public enum LogItemTypes
    {
        /// <summary>
        /// Values may be stored or compared as integers, so keep the numbering fixed.
        /// </summary>
        Header = 0,
        SubHeader = 1,
        Success = 2,
        Failure = 3,

        // The names the controller download log uses for the results above.
        OperationSuccess = Success,
        OperationFailed = Failure
    }
}
