namespace TelmeVan.Access.Common.Services
{
    /// <summary>
    /// Adds transaction type, namespace and source DB criteria to the base ID filters.
    /// </summary>
    public interface IAccessTransactionSubscriptionFilterSpec : IAccessSubscriptionFilterSpec
    {
        bool HasSourceDBIDs
        {
            get;
        }

        bool HasTransactionTypeIDs
        {
            get;
        }

        bool HasNamespaceIDs
        {
            get;
        }
         /// <summary>
         /// Pairs match the namespace and source DB together. Separate namespace and source DB
         /// lists cannot express "this namespace with that DB".
         /// </summary>
         bool HasNamespaceIDSourceDBIDPairs
        {
            get;
        }

        /// <summary>
        /// As in the base spec, each list has a single-value add, an array add and a clear.
        /// </summary>
        void AddTransactionTypeID(short id);
        void AddTransactionTypeID(short[] id);

        void ClearTransactionTypeIDs();

        void AddNamespaceID(short id);
        void AddNamespaceID(short[] id);

        void ClearNamespaceIDs();

        void AddSourceDBID(short id);
        void AddSourceDBID(short[] id);

        void ClearSourceDBIDs();

        /// <summary>
        /// Pairs are interface types, so callers may supply their own matching logic.
        /// </summary>
        void AddNamespaceIDSourceDBIDPair(INamespaceIDSourceDBIDPair pair);
        void AddNamespaceIDSourceDBIDPair(INamespaceIDSourceDBIDPair[] pair);
        void ClearNamespaceIDSourceDBIDPairs();

        /// <summary>
        /// Returns true if and only if the given transaction fields match the criteria defined in this instance.
        /// </summary>
        /// <param name="fields">The fields to match the filter spec against</param>
        bool Matches(IAccessTransactionFilterFields fields);

        /// <summary>
        /// This overload merges the transaction-only lists as well. The base AddTo takes only the
        /// base type.
        /// </summary>
        void AddTo(IAccessTransactionSubscriptionFilterSpec spec);
    }
}
