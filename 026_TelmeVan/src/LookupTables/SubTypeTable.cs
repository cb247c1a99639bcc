/*
 * Holds one subtype row: an id, a name and a namespace id, each set once by the constructor and
 * read-only from outside the class.
 */
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class SubTypeTable {
        public SubTypeTable(int subTypeId, string subTypeName, int nameSpaceId) {
            SubTypeId		= subTypeId;
            SubTypeName		= subTypeName;
            NameSpaceId		= nameSpaceId;
        }

        public int SubTypeId {
            get;
            private set;
        }

        public string SubTypeName {
            get;
            private set;
        }

        public int NameSpaceId {
            get;
            private set;
        }
    }
}
