namespace TelmeVan.Access.Common
{
    /// <summary>
    /// Menu flags that node collections return as their MenuMask for the host's tree menus. They
    /// share the bits of Constant's menu flags, so the hardware tree reads them as it reads those;
    /// entries that have no such flag take the next free bits.
    /// </summary>
    public enum NodeMenuItems
    {
        None = Constant.MenuNone,
        AddNew = Constant.MenuAdd,
        DeleteAll = Constant.MenuDelete,
        Copy = 8192,
        Paste = 16384
    }

    /// <summary>Menu flags of a node whose items are listed (e.g. ENGAGE locks).</summary>
    [System.Flags]
    public enum MenuState
    {
        Properties = Constant.MenuEdit,
        Delete = Constant.MenuDelete,
        Filter = 32768,
        MultiSelect = 65536
    }

    /// <summary>The menu strips of a controller node (MenuMask) and of its polling control (ControlMenuMask).</summary>
    public enum AppMenuStripType
    {
        SCPEditOnlyMenu = Constant.MenuEdit,
        SCPMenu = Constant.MenuEdit | Constant.MenuDelete | Constant.MenuDownload | Constant.MenuFirmware |
                  Constant.MenuStatistics | Constant.MenuRefresh | Constant.MenuPolling | Constant.MenuDiagnostics,
        SCPWriteCardsMenu = SCPMenu | 131072,
        SCPAutoTransactionControlOn = 262144,
        SCPAutoTransactionControlOff = 524288
    }

    /// <summary>The host's menu controller: what a collection node allows on its items.</summary>
    public static class MenuController
    {
        public enum MenuPostionAllowedInCollection
        {
            AddItemAllowed = Constant.MenuAdd,
            ModifyItemAllowed = Constant.MenuEdit,
            DeleteItemAllowed = Constant.MenuDelete
        }
    }
}
