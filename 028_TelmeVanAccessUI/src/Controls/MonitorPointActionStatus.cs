using TelmeVan.Access.Common;

namespace TelmeVan.Controls
{
    /// <summary>
    /// The status a monitor point's change-of-state control shows before a status report comes
    /// (ChangeOfStateControl.Status is a short): normal is the secure, inactive state.
    /// </summary>
    public static class MonitorPointActionStatus
    {
        public const short Normal = (short)ChangeStatuses.Inactive;
    }
}
