namespace TelmeVan.Common
{
    /// <summary>
    /// The menu entries a data collection offers in its MenuMask, as the access UI's LinkNode
    /// menu bits number them: New is Add (1), Delete is Delete (4); a collection without a
    /// properties entry starts from none.
    /// </summary>
    public enum tDataMenuMask
    {
        IDDataNoPropertyMenu = 0x0,
        IDDataNewMenu = 0x1,
        IDDataDeleteMenu = 0x4
    }
}
