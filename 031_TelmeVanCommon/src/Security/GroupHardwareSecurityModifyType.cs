namespace TelmeVan.Common.Security
{
    /// <summary>
    /// None is the first member and so the default value when nothing is set.
    /// </summary>
    public enum GroupHardwareSecurityModifyType
    {
        None,
        SaveOnly,
        InheritOnly,
        PushToBaseOnly,
        InheritAndPushToBase,
        NewItem
    }
}
