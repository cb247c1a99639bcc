namespace TelmeVan.Access.Common.DownloadStatus
{
    /// <summary>
    /// Implicit numbering gives NoChange zero, so a default value means no download needed.
    /// </summary>
    public enum DownloadChangeType
    {

        NoChange,
        DownloadRequired
    }
}
