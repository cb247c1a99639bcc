/*
 * Pairs a transaction type id with a source type id, one pair per instance, both fixed once the
 * constructor has run.
 */
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class TransactionTypeSourceTable {
        public TransactionTypeSourceTable(int transactionTypeId, int sourceTypeId) {
            TransactionTypeId   = transactionTypeId;
            SourceTypeId        = sourceTypeId;
        }

        public int TransactionTypeId {
            get;
            private set;
        }

        public int SourceTypeId {
            get;
            private set;
        }
    }
}
