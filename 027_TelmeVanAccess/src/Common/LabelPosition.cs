namespace TelmeVan.Access.Common;

public enum LabelPosition
{
    /// <summary>
    /// None is 1, not 0, so a default of 0 has no name here.
    /// </summary>
    Above = 2,
    Below = 3,
    None = 1,

    // The names the map icons use for no label.
    Hidden = None,
    Off = None
}
