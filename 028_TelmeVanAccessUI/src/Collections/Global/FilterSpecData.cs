using System.Collections.Generic;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Stores filtering infomation for status requests and transactions.
    /// </summary>
    public class FilterSpecData
    {
        /// <summary>
        /// The Namespace ID of the Global Group types.
        /// </summary>
        public short NameSpaceID { get; set; }
        /// <summary>
        /// The database points for the group.
        /// </summary>
        public List<short> DatabasePoints { get; set; }
        /// <summary>
        /// The Mercury Indicies of the global group types.
        /// </summary>
        public List<short> MercuryIndices { get; set; }
        /// <summary>
        /// The reply types corresponding to the global group.
        /// </summary>
        public List<MercurySCPReplyType> ReplyTypes { get; set; }
        /// <summary>
        /// The first Mercury Index for the Global Group Type.
        /// </summary>
        public short FirstMercuryIndex { get; set; }
        /// <summary>
        /// The last Mercury Index for the Global Group Type.
        /// </summary>
        public short LastMercuryIndex { get; set; }
    }
}
