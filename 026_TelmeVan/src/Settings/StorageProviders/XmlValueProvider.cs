namespace TelmeVan.Settings.StorageProviders
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Configuration;
    using TelmeVan.Utilities.IO;

    /// <summary>
    /// Handles settings stored in an XML configuration file
    /// </summary>
	class XmlValueProvider : IStorageProvider
	{
		#region Construction

		/// <summary>
		/// An empty path means the running executable's own config file is opened.
		/// </summary>
		public XmlValueProvider(string sectionName)
		{
            this.CurrentSectionName = sectionName;
            this._path = string.Empty;
    	}

        public XmlValueProvider(string sectionName, string path)
        {
            this.CurrentSectionName = sectionName;
            this._path = path;
        }
		#endregion	Construction

		#region IStorageProvider Members

        private string _path;
        private Configuration config;
        private KeystoneSettingsConfigurationSection section;

        public string CurrentSectionName { set; get; }

		/// <summary>
		/// GetConfiguration returns the already opened Configuration when there is one. After the
		/// first Read, later reads see that in-memory object, not later edits to the file on disk.
		/// Only Write reopens the file.
		/// </summary>
		public Dictionary<string, string> Read()
		{
            Dictionary<string, string> settings = null;
                        
            this.config = GetConfiguration();
            // A missing section raises FileNotFoundConfigSection. A section of another type makes
            // the cast throw InvalidCastException.
            this.section = (KeystoneSettingsConfigurationSection)config.GetSection(this.CurrentSectionName);
            
            if (this.section != null)
            {
                settings = new Dictionary<string,string>();
                foreach (KeyValueConfigurationElement element in section.Values)
                {
                    settings.Add(element.Key, element.Value);
                }
            }
            else
            {
                throw new FileNotFoundConfigSection("The configuration file could not be found for the section : " + CurrentSectionName);
            }

            // Finally we return the sectionValues back to the caller
            return settings;
		}

        /// <summary>
        /// Does nothing until Read or FileName has loaded the section.
        /// </summary>
        public void Write(Dictionary<string,string> value)
		{
            if (section != null)
            {
                //First we create a dynamic dictionary
                Dictionary<string, string> settings = value;

                //Add the dictionary values to the config section & save the file itself
                IDictionaryEnumerator ie = settings.GetEnumerator();

                //First we need to clear the config section to get rid of the previous associated values (if any)
                section.Values.Clear();
                
                //Now we add the values one by one
                while (ie.MoveNext())
                {
                    // Keys and values are stored as their ToString() text; a null value throws
                    // NullReferenceException.
                    section.Values.Add(ie.Key.ToString(), ie.Value.ToString());
                }

                // Minimal writes only properties that differ from inherited values. False means
                // the file is not forced to save when nothing changed.
                this.config.Save(ConfigurationSaveMode.Minimal, false);
                // Cleared so GetConfiguration opens the file afresh instead of returning the stale
                // object.
                this.config = null;

                // Since we now save a new version of the configuration file on the disk, we need to refresh
                // the configuration settings so we don't break any caching provider that would be listening
                // for changes.
                this.config = GetConfiguration();
                this.section = (KeystoneSettingsConfigurationSection)config.GetSection(this.CurrentSectionName);
            }
		}
        #endregion

        #region Public Members
        /// <summary>
        /// This is the section's configSource, the external file it is kept in; it is empty when
        /// the section is inline. The section is loaded on first use.
        /// </summary>
        public string FileName
        {
            get
            {
                string fileName = string.Empty;


                if (this.section == null)
                {
                    this.config = GetConfiguration();
                    this.section = (KeystoneSettingsConfigurationSection)config.GetSection(this.CurrentSectionName);                    
                }

                if (this.section != null)
                {
                    fileName = this.section.SectionInformation.ConfigSource;
                }

                return fileName;
            }
        }
        #endregion

        private Configuration GetConfiguration()
        {
            Configuration currentConfig = null;

            if (this.config == null)
            {
                if (_path == string.Empty)
                {
                    currentConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
                }
                else
                {
                    ExeConfigurationFileMap map = new ExeConfigurationFileMap();                    
                    map.ExeConfigFilename = this._path;
                    currentConfig = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None);
                }
            }
            else
            {
                currentConfig = this.config;
            }

            return currentConfig;
        }
	}
}
