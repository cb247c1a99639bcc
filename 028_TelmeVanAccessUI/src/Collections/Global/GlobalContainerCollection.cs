using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// The root of the globals tree: it holds the collections of the global groups, triggers
    /// and procedures.
    /// </summary>
    public class GlobalContainerCollection : AccessBOCollection
    {
        public GlobalContainerCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
        }
    }
}
