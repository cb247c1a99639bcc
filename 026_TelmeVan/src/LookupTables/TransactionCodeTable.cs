/*
 * Holds one transaction code row relating a source type id and a transaction code to a transaction
 * type id and a description id, plus a software-code flag.
 */
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class TransactionCodeTable {
        /// <summary>
        /// Arguments are copied in order with no checks, so any int values are accepted.
        /// </summary>
        public TransactionCodeTable(int sourceTypeId, int tranCode, int transactionTypeId, int transactionCodeDescriptionId, bool isSoftwareCode) {
			SourceTypeId        = sourceTypeId;
			TranCode		    = tranCode;
			TransactionTypeId   = transactionTypeId;
			TransactionCodeDescriptionId = transactionCodeDescriptionId;
            IsSoftwareCode      = isSoftwareCode;
        }

        public int SourceTypeId {
            get;
            private set;
        }

        public int TranCode {
            get;
            private set;
        }

		public int TransactionTypeId {
			get;
			private set;
		}

		public int TransactionCodeDescriptionId {
			get;
			private set;
		}

        /// <summary>
        /// A plain bool, unlike the nullable flags in some other lookup rows, so it is always true
        /// or false.
        /// </summary>
        public bool IsSoftwareCode {
            get;
            private set;
        }
    }
}
