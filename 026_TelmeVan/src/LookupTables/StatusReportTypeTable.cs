/*
 * Holds one status report type row with its id, name, description and namespace id, all fixed
 * after construction.
 */
using System.ComponentModel;
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class StatusReportTypeTable {
        /// <summary>
        /// Only name carries Localizable(false); the lowercase namespaceId argument is stored in
        /// the property spelled NameSpaceId, and no value is checked.
        /// </summary>
        public StatusReportTypeTable(int statusReportTypeId, [Localizable(false)] string name, string description, int namespaceId) {
            StatusReportTypeId  = statusReportTypeId;
            Name                = name;
            Description         = description;
            NameSpaceId         = namespaceId;
        }

        public int StatusReportTypeId {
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

        public int NameSpaceId {
            get;
            private set;
        }
    }
}
