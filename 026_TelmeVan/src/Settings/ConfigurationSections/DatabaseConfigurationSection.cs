/*
 * Holds one named configuration section whose key/value pairs live in a database. The section name
 * is handed to a SQLValueProvider; values are fetched from it on first access to Values and pushed
 * back whole by WriteConfigValues. DerivedValues is a separate in-memory Hashtable that is never
 * read from or written to storage.
 */
namespace TelmeVan.Settings.ConfigurationSections
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using TelmeVan.Settings.StorageProviders;

	public class DatabaseConfigurationSection : IConfigurationSection
	{
		#region Construction

        public DatabaseConfigurationSection(string sectionName, ConfigurationSectionType sectionType)
		{
			Name = sectionName;
			Type = sectionType;

			StorageProvider = new SQLValueProvider(sectionName);
		}

		#endregion	Construction

        private Dictionary<string, string> _sectionValues;
        private Hashtable _sectionDerivedValues;
        private SQLValueProvider StorageProvider;


        #region IConfigurationSection members

        public override string ToString()
        {
            return Name;
        }

        public string Name { get; set; }

        public ConfigurationSectionType Type { get; set; }

        /// <summary>
        /// Loads lazily: a null backing field, whether at start or after Values is set to null,
        /// makes the next get run a database read through ReadConfigValues.
        /// </summary>
        public Dictionary<string, string> Values
        {
            get 
            {
                if (_sectionValues == null)
                {
                    ReadConfigValues();
                }

                return _sectionValues;
            }
            set
            {
                _sectionValues = value;
            }
        }

        public Hashtable DerivedValues
        {
            get
            {
                if (_sectionDerivedValues == null)
                {
                    _sectionDerivedValues = new Hashtable();
                }

                return _sectionDerivedValues;
            }
            set
            {
                _sectionDerivedValues = value;
            }
        }

        public void ReadConfigValues()
        {
            Values = StorageProvider.Read();
        }

        /// <summary>
        /// Sends the whole dictionary; if nothing was loaded yet, the Values getter first reads it
        /// from the database, so the same rows are written back.
        /// </summary>
        public void WriteConfigValues()
        {
            StorageProvider.Write(Values);
        }

        #endregion
	}
}
