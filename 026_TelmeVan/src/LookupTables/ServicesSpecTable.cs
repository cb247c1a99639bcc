/*
 * Holds one service spec row: an id, a name, and the type and assembly names as plain strings, set
 * once in the constructor.
 */
using System.ComponentModel;
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
	public class ServicesSpecTable {
		/// <summary>
		/// Localizable(false) marks each string parameter as text not meant for translation; it has
		/// no effect at run time.
		/// </summary>
		public ServicesSpecTable( int servicesSpecId
								, [Localizable(false)] string name
								, [Localizable(false)] string typename
								, [Localizable(false)] string assemblyname ) {
			ServicesSpecId	= servicesSpecId;
			Name			= name;
			TypeName		= typename;
			AssemblyName	= assemblyname;
		}

        public int ServicesSpecId {
            get;
            private set;
        }

        public string Name {
            get;
            private set;
        }

		public string TypeName {
            get;
            private set;
		}

		public string AssemblyName {
			get;
			private set;
		}
	}
}
