/*
 * Holds one task menu row: an id, a description, a class name and an assembly name kept as plain
 * strings, and a product id, all set once by the constructor.
 */
using System.ComponentModel;
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class TaskMenuTable {
        public TaskMenuTable(int taskMenuId, string description, [Localizable(false)] string tClass, [Localizable(false)] string assembly, int productId) {
            TaskMenuId		= taskMenuId;
            Description		= description;
            TClass			= tClass;
            Assembly		= assembly;
			ProductId		= productId;
        }

        public int TaskMenuId {
            get;
            private set;
        }

        public string Description {
            get;
            private set;
        }

        /// <summary>
        /// TClass and Assembly are only stored here; nothing in this class loads or resolves them.
        /// </summary>
        public string TClass {
            get;
            private set;
        }

        public string Assembly {
            get;
            private set;
        }

		public int ProductId {
			get;
			private set;
		}
	}
}
