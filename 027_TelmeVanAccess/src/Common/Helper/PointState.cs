namespace TelmeVan.Access.Common.Helper
{
    /// <summary>
    /// Backed by short; stored or transmitted values rely on these exact numbers, so never renumber
    /// existing members.
    /// </summary>
    public enum PointState : short
    {
        Secure = 0,
        Masked = 1,
        Alarm = 2,
        Offline = 100,
        Off = 500,
        On = 501,
        Normal = 502,
    }
}
