/*
 * Looks up an access control reader by id or by name. Each lookup joins reader rows to node rows
 * on the shared id and keeps only nodes in six lock namespaces. It returns an immutable record of
 * id, node name and namespace, built by one query through the caller's data context. The result is
 * null when nothing matches, and SingleOrDefault throws when several rows match.
 */
using System.Data.Linq;
using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.Common.JournalHandlers
{
    public class AcrDetails
    {
        public readonly short AcrId;
        public readonly string Name;
        public readonly short NamespaceId;

        /// <summary>
        /// Private, so instances come only from the two query projections.
        /// </summary>
        private AcrDetails(short acrId, string name, short namespaceId)
        {
            AcrId = acrId;
            Name = name;
            NamespaceId = namespaceId;
        }

        /// <summary>
        /// Matches on the reader id, so the join yields at most one node per reader only if node
        /// ids are unique.
        /// </summary>
        public static AcrDetails GetDetails(short acrId, PremisysDataContext db)
        {
            return (from a in db.AccessControlReaders
                    join n in db.Nodes on a.ACR_ID equals n.Node_ID
                    where (n.NameSpace_ID == NameSpaceIdEnum.NdeLock ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedNdeLock ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedSchlageControl ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedLELock ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedRmruLock ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedCteLock) &&
                          a.ACR_ID == acrId
                    select new AcrDetails(a.ACR_ID,
                                          n.Name,
                                          n.NameSpace_ID))
                .SingleOrDefault();
        }

        /// <summary>
        /// Matches on node name; two allowed readers sharing a name make this call throw instead of
        /// returning either.
        /// </summary>
        public static AcrDetails GetDetails(string acrName, PremisysDataContext db)
        {
            return (from a in db.AccessControlReaders
                    join n in db.Nodes on a.ACR_ID equals n.Node_ID
                    where (n.NameSpace_ID == NameSpaceIdEnum.NdeLock ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedNdeLock ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedSchlageControl ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedLELock ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedRmruLock ||
                           n.NameSpace_ID == NameSpaceIdEnum.LinkedCteLock) &&
                          n.Name == acrName
                    select new AcrDetails(a.ACR_ID,
                                          n.Name,
                                          n.NameSpace_ID))
                .SingleOrDefault();
        }
    }
}
