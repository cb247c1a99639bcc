/*
 * Relates a source type id, a transaction type id and a transaction code to a display state id,
 * with all four set once by the constructor.
 */
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class TransactionDisplayStateTable {
        /// <summary>
        /// Parameter order is source type, display state, transaction type, then code; all four are
        /// ints, so swapped arguments still compile.
        /// </summary>
        public TransactionDisplayStateTable(int sourceTypeId, int displayStateId, int transactionTypeId, int tranCode) {
			SourceTypeId	  = sourceTypeId;
			DisplayStateId  = displayStateId;
			TransactionTypeId		= transactionTypeId;
			TranCode	= tranCode;
		}

        public int SourceTypeId {
            get;
            private set;
        }

		public int DisplayStateId {
			get;
			private set;
		}

		public int TransactionTypeId {
			get;
			private set;
		}

		public int TranCode {
			get;
			private set;
		}
	}
}
