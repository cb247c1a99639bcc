/*
 * Holds one transaction type row: an id, a name, a description and a monitoring default that may
 * be null, all set once by the constructor.
 */
using System.ComponentModel;
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class TransactionTypeTable {
        public TransactionTypeTable(int transactionTypeId, string name, string description, bool? monitorDefault) {
            TransactionTypeId   = transactionTypeId;
            Name                = name;
            Description         = description;
            MonitorDefault      = monitorDefault;
        }

        public int TransactionTypeId {
            get;
            private set;
        }

        public string Name {
            get;
            private set;
        }

        public string Description {
            get;
            private set;
        }

        /// <summary>
        /// Nullable, so null is kept apart from false, whereas TransactionSourceTypeTable uses a
        /// plain bool for its flag.
        /// </summary>
        public bool? MonitorDefault {
            get;
            private set;
        }
    }
}
