namespace TelmeVan.Access.Common.Entities
{
    /// <summary>
    /// Panel status enumeration.  Lists current panel status.
    /// </summary>
    public enum PanelStatus
    {
        /// <summary>This is an unspecified status.</summary>
        Unspecified=0,

        /// <summary>This is to flag a panel which is offline.</summary>
        Offline = 1,

        /// <summary>This is used to flag a panel as Online.</summary>
        Online = 2,
        
        /// <summary>This is to flag a panel which may be Online, but requires a reset.</summary>
        ResetRequired = 3
    }
}
