/*
 * Holds one named configuration section read from an XML configuration file through
 * XmlValueProvider, loading its values on first access and saving them back as a whole. The
 * one-argument constructor also has XmlCachingProvider watch the section's file and reloads the
 * values whenever that provider reports the cache invalidated. The constructor that takes a path
 * sets up no caching provider, so its values change only through explicit reads or assignments.
 * DerivedValues is an in-memory Hashtable kept apart from the file.
 */
namespace TelmeVan.Settings.ConfigurationSections
{
    using System.Collections;
    using System.Collections.Generic;
    using TelmeVan.Settings.CachingProviders;
    using TelmeVan.Settings.StorageProviders;

	public class FileConfigurationSection : IConfigurationSection
	{
		private Dictionary<string, string> _sectionValues;
        private Hashtable _sectionDerivedValues;
        private XmlValueProvider StorageProvider;
        private XmlCachingProvider CachingProvider;

		#region Construction

        public FileConfigurationSection(string sectionName, ConfigurationSectionType sectionType)
		{
			Name = sectionName;
			Type = sectionType;
			_sectionValues = null;
			_sectionDerivedValues = null;

            // StorageProvider must exist before FileName is read on the next line, since FileName
            // returns an empty string while StorageProvider is null.
            StorageProvider = new XmlValueProvider(sectionName);

            CachingProvider = new XmlCachingProvider(this.FileName, sectionName);
            // The handler is attached before StartWatching, so any invalidation raised once
            // watching begins reaches it.
            CachingProvider.CacheInvalidated += new CacheInvalidatedDelegate(CachingProvider_CacheInvalidated);
            CachingProvider.StartWatching();
		}


        public FileConfigurationSection(string sectionName, ConfigurationSectionType sectionType, string path)
        {
            Name = sectionName;
            Type = sectionType;
            _sectionValues = null;
            _sectionDerivedValues = null;

            StorageProvider = new XmlValueProvider(sectionName,path);
        }


		/// <summary>
		/// Runs when the caching provider raises CacheInvalidated; the lock on this instance
		/// serializes overlapping reloads, and ReadConfigValues replaces the whole Values
		/// dictionary rather than merging into it.
		/// </summary>
		private void CachingProvider_CacheInvalidated(string SectionName)
		{
			// Make sure that we don't stomp.
			lock (this)
			{
				AppContext.One.Logger.Log("The cache has been invalidated, reloading");

                //Reload the configuration file to retrieve the latest values
				ReadConfigValues();
			}
		}
		#endregion	Construction

        #region IConfigurationSection members

        public override string ToString()
        {
            return Name;
        }

        public string Name { get; set; }

        public ConfigurationSectionType Type { get; set; }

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


        public void WriteConfigValues()
        {
            StorageProvider.Write(Values);
        }
        #endregion

        #region Public Members
        /// <summary>
        /// Delegates to the storage provider, which opens the configuration if its section is not
        /// yet loaded and returns the section's ConfigSource, or an empty string when the section
        /// is missing.
        /// </summary>
        public string FileName
        {
            get
            {
                string fileName = string.Empty;

                if (this.StorageProvider != null)
                {
                    fileName = this.StorageProvider.FileName;
                }

                return fileName;
            }
        }
        #endregion
	}
}
