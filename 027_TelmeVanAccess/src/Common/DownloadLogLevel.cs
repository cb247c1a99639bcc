namespace TelmeVan.Access.Common;

/*
 * High level summary data, or detail
*/
public enum DownloadLogLevel
{
    /// <summary>
    /// Zero is the summary level, which the default value gives.
    /// </summary>
    summary = 0,
    detail = 1,

    // The names the download dialog uses for the two levels.
    Summary = summary,
    Detailed = detail
}
