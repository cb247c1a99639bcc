/*
 * Transaction fields that filters match against: ID, type, namespace and source database, plus a
 * check against a list of namespace/source-database pairs.
 */
using System.Collections.Generic;

namespace TelmeVan.Access.Common.Services
{
    public interface IAccessTransactionFilterFields : IAccessFilterFields
    {
        long TransactionID
        {
            get;
        }

        short TransactionTypeID
        {
            get;
        }

        short NamespaceID
        {
            get;
        }

        short SourceDBID
        {
            get;
        }

        bool MatchesContainedNamespaceIDSourceDBIDPair(List<INamespaceIDSourceDBIDPair> list);
    }
}
