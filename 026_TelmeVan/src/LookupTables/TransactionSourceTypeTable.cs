/*
 * Holds one transaction source type row: an id, a name, a description, a monitoring default flag
 * and a UI id string, all set once by the constructor.
 */
using System.ComponentModel;
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class TransactionSourceTypeTable {
        public TransactionSourceTypeTable(int sourceTypeId, string name, string description, bool monitorDefault, [Localizable(false)] string uiId) {
            SourceTypeId		= sourceTypeId;
            Name				= name;
            Description			= description;
            MonitorDefault	    = monitorDefault;
            UIId                = uiId;
        }

        public int SourceTypeId {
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
        /// A plain bool, unlike the nullable MonitorDefault of TransactionTypeTable, so it is never
        /// null.
        /// </summary>
        public bool MonitorDefault {
            get;
            private set;
        }

        public string UIId {
            get;
            private set;
        }
    }
}
