/*
 * Holds one SIO type row: an id, a name, a description and three optional counts, each set once by
 * the constructor and read-only outside the class.
 */
using System.ComponentModel;
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class SIOTypeTable {
         public SIOTypeTable(int sioTypeId, string name, string description, int? readerCnt, int? inputCnt, int? outputCnt) {
            SIOTypeId       = sioTypeId;
            Name            = name;
            Description     = description;
			ReaderCnt		= readerCnt;
			InputCnt		= inputCnt;
			OutputCnt		= outputCnt;
        }

        public int SIOTypeId {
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
		/// All three counts are nullable and stored as given, so a missing count stays null rather
		/// than becoming zero.
		/// </summary>
		public int? ReaderCnt {
			get;
			private set;
		}

		public int? InputCnt {
			get;
			private set;
		}

		public int? OutputCnt {
			get;
			private set;
		}
	}
}
