namespace TelmeVan.AccessUI
{
    /// <summary>
    /// What an NDE lock does on a holiday. The values are the indexes of the action list of the
    /// holiday dialog and are stored as the holiday's ActionId; the first is the default.
    /// </summary>
    public enum HolidayAction : short
    {
        Disable = 0,
    }
}
