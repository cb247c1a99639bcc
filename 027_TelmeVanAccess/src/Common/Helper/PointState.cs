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

        // States the access UI starts a point or a roll-up with before a status is known; they
        // have no number above and take the next free ones.
        Unknown = 503,
        Unset = 504,
    }
}
