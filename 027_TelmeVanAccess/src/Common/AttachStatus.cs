namespace TelmeVan.Access.Common;

public enum AttachStatus : short
{
    NotAttached = 0,
    PANEL_NOT_ATTACHED = NotAttached,
    AttachedPrimary = 1,
    AttachedAlternate = 2,
    /// <summary>
    /// Value 3 is the bitwise OR of Primary (1) and Alternate (2).
    /// </summary>
    AttachedBoth = 3,
    Unspecified = 4,

    // The names the access UI uses for a panel attached to no service.
    AttachNo = NotAttached,
    Detached = NotAttached
}
