/*
 * Relates a status report type id and a code-determined status value to a display state id; the
 * three ints are set once by the constructor and cannot be changed from outside.
 */
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class StatusReportDisplayStateTable {
        public StatusReportDisplayStateTable(int statusReportTypeId, int codeDeterminedStatus, int displayStateId) {
			StatusReportTypeId = statusReportTypeId;
			CodeDeterminedStatus = codeDeterminedStatus;
			DisplayStateId = displayStateId;
		}

        public int StatusReportTypeId {
            get;
            private set;
        }

		public int CodeDeterminedStatus {
			get;
			private set;
		}

		public int DisplayStateId {
			get;
			private set;
		}
	}
}
