/*
 * Describes which transactions a subscriber wants. On top of the base spec, four optional sets
 * filter by transaction type, namespace, source database, and namespace/source-database pair. A
 * null set leaves its category unset; Add methods fill a set, and Clear methods return it to null.
 * Matches needs the base check and every category to pass. Combine merges several specs by cloning
 * the first and folding the rest in with AddTo.
 */
namespace TelmeVan.Access.Eventing.Transactions
{
    using System;
    using System.Text;
    using System.Collections.Generic;
    using TelmeVan.Access.Common.Services;

    /// <summary>
    /// This class represents specifications for transaction subscriptions.
    /// </summary>
    [Serializable]
    public class AccessTransactionSubscriptionFilterSpec :
        AccessSubscriptionFilterSpecBase,
        IAccessTransactionSubscriptionFilterSpec
    {
        /// <summary>
        /// Each list stays null until an Add call; the Has properties and the array getters all
        /// read these fields.
        /// </summary>
        private List<short> _transactionTypeIDs;
        private List<short> _namespaceIDs;
        private List<short> _sourceDBIDs;
        private List<INamespaceIDSourceDBIDPair> _namespaceSourceDBIDs;

        /// <summary>
        /// Initializes a new instance of the <see cref="AccessTransactionSubscriptionFilterSpec"/> class.
        /// </summary>
        public AccessTransactionSubscriptionFilterSpec()
        {
            // Every category starts null, the same state that the Clear methods and Clear restore.
            this._transactionTypeIDs = null;
            this._namespaceIDs = null;
            this._sourceDBIDs = null;
            this._namespaceSourceDBIDs = null;
        }

        #region IAccessTransactionSubscriptionFilterSpec Members
        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.HasTransactionTypeIDs"/>
        /// </summary>
        public bool HasTransactionTypeIDs =>
            !GetIsEmpty(this._transactionTypeIDs);

        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.TransactionTypeIDs"/>
        /// </summary>
        public short[] TransactionTypeIDs
        {
            get
            {
                // Returns null for an unset category and otherwise a new array, so callers
                // changing it do not alter the spec. The array overloads of Add ignore that null,
                // which Clone relies on.
                if (this._transactionTypeIDs == null)
                {
                    return null;
                }
                return this._transactionTypeIDs.ToArray();
            }
        }

        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.HasNamespaceIDs"/>
        /// </summary>
        public bool HasNamespaceIDs =>
            !GetIsEmpty(this._namespaceIDs);

        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.NamespaceIDs"/>
        /// </summary>
        public short[] NamespaceIDs
        {
            get
            {
                if (this._namespaceIDs == null)
                {
                    return null;
                }
                return this._namespaceIDs.ToArray();
            }
        }

        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.HasSourceDBIDs"/>
        /// </summary>
        public bool HasSourceDBIDs =>
            !GetIsEmpty(this._sourceDBIDs);

        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.SourceDBIDs"/>
        /// </summary>
        public short[] SourceDBIDs
        {
            get
            {
                if (this._sourceDBIDs == null)
                {
                    return null;
                }
                return this._sourceDBIDs.ToArray();
            }
        }

        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.HasNamespaceIDSourceDBIDPairs"/>
        /// </summary>
        public bool HasNamespaceIDSourceDBIDPairs =>
                !GetIsEmpty(this._namespaceSourceDBIDs);

        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.NamespaceIDSourceDBIDPairs"/>
        /// </summary>
        public INamespaceIDSourceDBIDPair[] NamespaceIDSourceDBIDPairs
        {
            get
            {
                // The array is new, but the pair objects in it are the same instances the spec
                // holds.
                if (this._namespaceSourceDBIDs == null)
                {
                    return null;
                }
                return this._namespaceSourceDBIDs.ToArray();
            }
        }
        #endregion IAccessTransactionSubscriptionFilterSpec Members

        /// <summary>
        /// <see cref="AccessSubscriptionFilterSpecBase.Description_add"/>
        /// </summary>
        public override void Description_add(StringBuilder sb)
        {
            // The base description comes first, then the four sets separated by single spaces,
            // each formatted by the base Append helper.
            base.Description_add(sb);
            // The check looks at the whole builder, so any earlier text, not only the base part,
            // adds the space.
            if (sb.Length > 0)
            {
                sb.Append(" ");
            }
            Append(this._transactionTypeIDs, "TransactionTypeIDs", sb);
            sb.Append(" ");
            Append(this._namespaceIDs, "NamespaceIDs", sb);
            sb.Append(" ");
            Append(this._sourceDBIDs, "SourceDBIDs", sb);
            sb.Append(" ");
            Append(this._namespaceSourceDBIDs,
                "NamespaceIDSourceDBIDPairs", sb);
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddTransactionTypeID"/>
        /// </summary>
        public void AddTransactionTypeID(short id)
        {
            // AddItem receives the field by ref, so it can replace the list itself rather than
            // only add to an existing one.
            AddItem(ref this._transactionTypeIDs, id);
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddTransactionTypeID"/>
        /// </summary>
        public void AddTransactionTypeID(short[] ids)
        {
            // A null array is a no-op. Otherwise each ID goes through the single overload, so
            // AddItem's handling applies per element.
            if (ids == null)
            {
                return;
            }
            foreach (short id in ids)
            {
                this.AddTransactionTypeID(id);
            }
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.ClearTransactionTypeIDs"/>
        /// </summary>
        public void ClearTransactionTypeIDs()
        {
            // Setting null, rather than emptying the list, returns the category to its unset
            // state.
            this._transactionTypeIDs = null;
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddNamespaceID"/>
        /// </summary>
        public void AddNamespaceID(short id)
        {
            AddItem(ref this._namespaceIDs, id);
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddNamespaceID"/>
        /// </summary>
        public void AddNamespaceID(short[] ids)
        {
            if (ids == null)
            {
                return;
            }
            foreach (short id in ids)
            {
                this.AddNamespaceID(id);
            }
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.ClearNamespaceIDs"/>
        /// </summary>
        public void ClearNamespaceIDs()
        {
            this._namespaceIDs = null;
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddSourceDBID"/>
        /// </summary>
        public void AddSourceDBID(short id)
        {
            AddItem(ref this._sourceDBIDs, id);
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddSourceDBID"/>
        /// </summary>
        public void AddSourceDBID(short[] ids)
        {
            if (ids == null)
            {
                return;
            }
            foreach (short id in ids)
            {
                this.AddSourceDBID(id);
            }
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.ClearSourceDBIDs"/>
        /// </summary>
        public void ClearSourceDBIDs()
        {
            this._sourceDBIDs = null;
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddNamespaceIDSourceDBIDPair"/>
        /// </summary>
        public void AddNamespaceIDSourceDBIDPair(
            short namespaceID, short sourceDBID)
        {
            // Wraps the two values in a NamespaceIDSourceDBIDPair so they are later matched
            // together, not independently.
            this.AddNamespaceIDSourceDBIDPair(
                new NamespaceIDSourceDBIDPair(namespaceID, sourceDBID));
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddNamespaceIDSourceDBIDPair"/>
        /// </summary>
        public void AddNamespaceIDSourceDBIDPair(
            INamespaceIDSourceDBIDPair pair)
        {
            AddItem(ref this._namespaceSourceDBIDs, pair);
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddNamespaceIDSourceDBIDPair"/>
        /// </summary>
        public void AddNamespaceIDSourceDBIDPair(
            INamespaceIDSourceDBIDPair[] pairs)
        {
            if (pairs == null)
            {
                return;
            }
            // The loop casts each element to NamespaceIDSourceDBIDPair, so an element of another
            // INamespaceIDSourceDBIDPair type throws InvalidCastException. Null elements pass the
            // cast and reach AddItem.
            foreach (NamespaceIDSourceDBIDPair pair in pairs)
            {
                this.AddNamespaceIDSourceDBIDPair(pair);
            }
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.ClearNamespaceIDSourceDBIDPairs"/>
        /// </summary>
        public void ClearNamespaceIDSourceDBIDPairs()
        {
            this._namespaceSourceDBIDs = null;
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.Matches"/>
        /// </summary>
        public bool Matches(IAccessTransactionFilterFields fields)
        {
            // A null argument never matches. Otherwise every test must pass in turn: the base
            // fields, each ID set checked with the base Matches helper, then the pair set.
            // Example: types {5} and namespaces {1}, with fields of type 5 and namespace 2, passes
            // the type check and fails at the namespace check.
            if (fields == null)
            {
                return false;
            }
            if (!base.Matches(fields))
            {
                return false;
            }
            if (!Matches(this._transactionTypeIDs,
                fields.TransactionTypeID))
            {
                return false;
            }
            if (!Matches(this._namespaceIDs,
                fields.NamespaceID))
            {
                return false;
            }
            if (!Matches(this._sourceDBIDs,
                fields.SourceDBID))
            {
                return false;
            }
            // The pair test runs last and is the only one that checks namespace and source
            // database as a combination.
            if (!this.MatchesNamespaceIDSourceDBIDPair(fields))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.AddTo"/>
        /// </summary>
        public void AddTo(
            IAccessTransactionSubscriptionFilterSpec spec)
        {
            // Merges this spec into spec, starting with the base part, then each category; the Has
            // properties negate the base GetIsEmpty test. If this side has no values, spec's
            // category is cleared. If both sides have values, this side's IDs are added to spec's.
            // If only this side has values, spec's category is left as it was. Example: this types
            // {5} and spec {7} gives {7,5}; this types unset and spec {7} clears spec.
            base.AddTo(spec);
            if (!this.HasTransactionTypeIDs)
            {
                spec.ClearTransactionTypeIDs();
            }
            else if (spec.HasTransactionTypeIDs)
            {
                // This line is reached only when both sides hold values, so spec's existing IDs
                // are kept and extended.
                spec.AddTransactionTypeID(this.TransactionTypeIDs);
            }
            if (!this.HasNamespaceIDs)
            {
                spec.ClearNamespaceIDs();
            }
            else if (spec.HasNamespaceIDs)
            {
                spec.AddNamespaceID(this.NamespaceIDs);
            }
            if (!this.HasSourceDBIDs)
            {
                spec.ClearSourceDBIDs();
            }
            else if (spec.HasSourceDBIDs)
            {
                spec.AddSourceDBID(this.SourceDBIDs);
            }
            if (!this.HasNamespaceIDSourceDBIDPairs)
            {
                spec.ClearNamespaceIDSourceDBIDPairs();
            }
            else if (spec.HasNamespaceIDSourceDBIDPairs)
            {
                spec.AddNamespaceIDSourceDBIDPair(this.NamespaceIDSourceDBIDPairs);
            }
        }

        /// <summary>
        /// <see cref="IAccessTransactionSubscriptionFilterSpec.Clear"/>
        /// </summary>
        public override void Clear()
        {
            // Clears the base part before the four categories, leaving all four unset.
            base.Clear();
            this._transactionTypeIDs = null;
            this._namespaceIDs = null;
            this._sourceDBIDs = null;
            this._namespaceSourceDBIDs = null;
        }

        /// <summary>
        /// This returns a copy of the calling obect.
        /// </summary>
        /// <returns>
        /// a copy of the calling object.
        /// </returns>
        public AccessTransactionSubscriptionFilterSpec Clone()
        {
            // Copies the base part through Clone_add, then each category's values through the
            // array getters. Unset categories yield null, which the Add overloads skip, so they
            // stay unset in the clone too.
            var spec = new AccessTransactionSubscriptionFilterSpec();
            this.Clone_add(spec);
            spec.AddNamespaceID(this.NamespaceIDs);
            spec.AddNamespaceIDSourceDBIDPair(this.NamespaceIDSourceDBIDPairs);
            spec.AddSourceDBID(this.SourceDBIDs);
            spec.AddTransactionTypeID(this.TransactionTypeIDs);
            return spec;
        }

        /// <summary>
        /// <see cref="AccessSubscriptionFilterSpecBase.Combine"/>
        /// </summary>
        public static AccessTransactionSubscriptionFilterSpec Combine(
            AccessTransactionSubscriptionFilterSpec[] specs)
        {
            // Null or empty input gives a fresh spec with every category unset.
            if (specs == null || specs.Length < 1)
            {
                return new AccessTransactionSubscriptionFilterSpec();
            }
            // The first spec is cloned so that no input is modified; each later spec is merged
            // into the clone with AddTo. Every element must be non-null. Example: types {1} and
            // {2} combine to {1,2}, while {1} and an unset spec combine to unset.
            AccessTransactionSubscriptionFilterSpec spec = specs[0].Clone();
            for (int i = 1; i < specs.Length; i++)
            {
                specs[i].AddTo(spec);
            }
            return spec;
        }

        /// <summary>
        /// <see cref="AccessTransactionSubscriptionFilterSpec.MatchesNamespaceIDSourceDBIDPair"/>
        /// </summary>
        private bool MatchesNamespaceIDSourceDBIDPair(
            IAccessTransactionFilterFields fields)
        {
            if (fields == null)
            {
                return false;
            }
            // When the base IsUnfiltered reports the pair set as unfiltered, every transaction
            // passes this test. Otherwise the fields must match at least one listed pair.
            if (IsUnfiltered(this._namespaceSourceDBIDs))
            {
                return true;
            }
            return fields.MatchesContainedNamespaceIDSourceDBIDPair(
                this._namespaceSourceDBIDs);
        }
    }
}
