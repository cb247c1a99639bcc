using System.Collections.Generic;

namespace TelmeVan.Access.Caching
{
    /// <summary>Identifies a node's status in the global status cache: its namespace and node ID.</summary>
    public class GlobalStatusCacheKey
    {
        public short NameSpaceID { get; set; }

        public short NodeID { get; set; }

        public class GlobalStatusCacheKeyComparer : IEqualityComparer<GlobalStatusCacheKey>
        {
            public bool Equals(GlobalStatusCacheKey x, GlobalStatusCacheKey y)
            {
                return x.NameSpaceID == y.NameSpaceID && x.NodeID == y.NodeID;
            }

            public int GetHashCode(GlobalStatusCacheKey obj)
            {
                return (obj.NameSpaceID << 16) ^ obj.NodeID;
            }
        }
    }
}
