namespace TelmeVan.Access.Common.DownloadStatus
{
    /// <summary>
    /// Implicit numbering gives NoChange zero, so a default value means no download needed.
    /// </summary>
    public enum DownloadChangeType
    {

        NoChange,
        DownloadRequired,

        // The names the access UI's global objects set for the two results above.
        None = NoChange,
        HardwareOnlyUpdate = DownloadRequired,
        Procedure = DownloadRequired,
        TimeMode = DownloadRequired
    }
}
