/*
 * Links a service spec to a services server by their two ids under its own row id, with an enabled
 * flag that may be null.
 */
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class ServicesServerServicesTable {
        public ServicesServerServicesTable(int servicesServerServicesId, int servicesSpecId, int servicesServerId, bool? enabled) {
            ServicesServerServicesId	= servicesServerServicesId;
            ServicesSpecId				= servicesSpecId;
            ServicesServerId			= servicesServerId;
            Enabled						= enabled;
        }

        public int ServicesServerServicesId {
            get;
            private set;
        }

        public int ServicesSpecId {
            get;
            private set;
        }

		public int ServicesServerId {
            get;
            private set;
		}

		/// <summary>
		/// Null is stored as given, so it stays distinct from false.
		/// </summary>
		public bool? Enabled {
			get;
			private set;
		}
	}
}
