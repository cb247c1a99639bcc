/*
 * Captures the routing values of one controller transaction so subscription filters can test them.
 * Read builds an instance straight from the transaction's properties. The base class keeps site,
 * channel, panel, source and an AccessTransactionEvent wrapping the transaction. This class adds
 * type, namespace and source database, plus a check that matches namespace and source database
 * together.
 */
namespace TelmeVan.Access.Eventing.Transactions
{
    using System;
    using System.Text;
    using System.Collections.Generic;
    using TelmeVan.Access.Common.ReplyClasses;
    using TelmeVan.Access.Common.Services;

    [Serializable]
    public class AccessTransactionFilterFields :
        AccessFilterFields,
        IAccessTransactionFilterFields
    {
        /// <summary>
        /// These are set once in the constructor; nothing in the class changes them later.
        /// </summary>
        private long _transactionID;
        private short _transactionTypeID;
        private short _namespaceID;
        private short _sourceDBID;

        /// <summary>
        /// The base receives a new event wrapping the same transaction, which the Event property
        /// casts back. A null transaction throws when TransactionId is read; Read catches that
        /// unless throwOnError is set.
        /// </summary>
        public AccessTransactionFilterFields(
            SCPReplyTransaction transaction,
            short siteID,
            short channelID,
            short panelID,
            short transactionTypeID,
            short namespaceID,
            short sourceID,
            short sourceDBID)
            : base(siteID, channelID, panelID, sourceID,
            new AccessTransactionEvent(transaction))
        {
            this._transactionID = transaction.TransactionId;
            this._transactionTypeID = transactionTypeID;
            this._namespaceID = namespaceID;
            this._sourceDBID = sourceDBID;
        }

        /// <summary>
        /// Hides the base Event with the transaction type; the cast holds because this constructor
        /// passes an AccessTransactionEvent.
        /// </summary>
        public new AccessTransactionEvent Event => (AccessTransactionEvent)base.Event;

        #region IAccessTransactionFilterFields Members
        /// <summary>
        /// <see cref="IAccessTransactionFilterFields.TransactionID"/>
        /// </summary>
        public long TransactionID => this._transactionID;

        /// <summary>
        /// <see cref="IAccessTransactionFilterFields.TransactionTypeID"/>
        /// </summary>
        public short TransactionTypeID => this._transactionTypeID;

        /// <summary>
        /// <see cref="IAccessTransactionFilterFields.NamespaceID"/>
        /// </summary>
        public short NamespaceID => this._namespaceID;

        /// <summary>
        /// <see cref="IAccessTransactionFilterFields.SourceDBID"/>
        /// </summary>
        public short SourceDBID => this._sourceDBID;

        /// <summary>
        /// <see cref="IAccessTransactionFilterFields.MatchesContainedNamespaceIDSourceDBIDPair"/>
        /// </summary>
        public bool MatchesContainedNamespaceIDSourceDBIDPair(
            List<INamespaceIDSourceDBIDPair> list)
        {
            try
            {
                // Each element is cast to NamespaceIDSourceDBIDPair. A null list, or an element of
                // another INamespaceIDSourceDBIDPair type, throws, and the catch turns that into
                // false even if a later pair would match. Example: list [(3,7),(3,8)] with
                // NamespaceID 3 and SourceDBID 8 skips the first pair and returns true on the
                // second.
                foreach (NamespaceIDSourceDBIDPair p in list)
                {
                    // Null entries are skipped rather than treated as a failure.
                    if (p == null || !p.Matches(this))
                    {
                        continue;
                    }
                    return true;
                }
                return false;
            }
            catch (Exception)
            {
                return false;
            }
        }
        #endregion IAccessTransactionFilterFields Members

        /// <summary>
        /// Adds a description of all the stored values.
        /// </summary>
        public override void Description_add(StringBuilder sb)
        {
            base.Description_add(sb);
            // The separator test looks at the whole builder, so text written before this call also
            // adds the leading space. Output looks like TransactionID=42 TransactionTypeID=5
            // NamespaceID=1 SourceDBID=2.
            if (sb.Length > 0)
            {
                sb.Append(" ");
            }
            sb.Append("TransactionID=");
            sb.Append(this._transactionID);
            sb.Append(" TransactionTypeID=");
            sb.Append(this._transactionTypeID);
            sb.Append(" NamespaceID=");
            sb.Append(this._namespaceID);
            sb.Append(" SourceDBID=");
            sb.Append(this._sourceDBID);
        }

        /// <summary>
        /// Builds the fields from the transaction's own properties. With throwOnError false, any
        /// failure yields null instead of an exception; examples are a null transaction, or a
        /// TransType outside the short range, which Convert.ToInt16 rejects.
        /// </summary>
        public static AccessTransactionFilterFields Read(
            SCPReplyTransaction transaction,
            bool throwOnError)
        {
            AccessTransactionFilterFields fields = null;
            try
            {
                fields = new AccessTransactionFilterFields(
                    transaction,
                    transaction.SiteId,
                    transaction.ChannelId,
                    transaction.PanelNumber,
                    Convert.ToInt16(transaction.TransType),
                    transaction.NamespaceId,
                    transaction.SourceNum,
                    transaction.SourceDatabaseId);
            }
            catch (Exception)
            {
                if (throwOnError)
                {
                    throw;
                }
            }
            return fields;
        }
    }
}
