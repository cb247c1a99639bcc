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
        NewItem,
        // The modes the access layer's permission editing asks for.
        All,
        UpdateIsInherited,
        IfNotExistInsertAndSetMode,
        DeleteAndSetMode,
        IfNotExistInsert,
        InheritIfMissing
    }
}
