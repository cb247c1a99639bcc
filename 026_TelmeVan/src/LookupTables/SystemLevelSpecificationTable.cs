/*
 * Holds one system level specification row: an id, a name, an optional integer value and a
 * description, set once by the constructor.
 */
using System.ComponentModel;
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class SystemLevelSpecificationTable {
        public SystemLevelSpecificationTable(int slsId, [Localizable(false)] string name, int? value, [Localizable(false)] string description) {
            SLSId			= slsId;
            Name			= name;
            Value			= value;
            Description		= description;
        }

        public int SLSId {
            get;
            private set;
        }

        public string Name {
            get;
            private set;
        }

        /// <summary>
        /// A null value is stored as given, so it stays distinct from zero.
        /// </summary>
        public int? Value {
            get;
            private set;
        }

		public string Description {
            get;
            private set;
        }
    }
}
