/*
 * Loads the application's configuration sections once per store and gives keyed access to their
 * values. Construction first reads the local file section "LocalConfig" from the given path. From
 * it, it takes the System DB server, database and decrypted credentials, opens a SQL connection
 * with a configured retry count and delay, and runs ID_GetAllConfigSections to learn which
 * sections exist. Each usable row becomes a file-backed or database-backed section in a name-keyed
 * dictionary that every later read or write goes through. Any failure during construction surfaces
 * as AppSettingsInitializationException.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Threading;
using TelmeVan.Data.SqlClient;
using TelmeVan.Settings.ConfigurationSections;
using TelmeVan.Utilities;

namespace TelmeVan.Settings
{
	/// <summary>
	/// Exposes one required element, "ArrayOfEntry", as a key/value collection; the property is
	/// registered in the static constructor so it exists before any instance is read.
	/// </summary>
	internal class KeystoneSettingsConfigurationSection: ConfigurationSection 
	{
		private static ConfigurationProperty propKeyValue;
		private static ConfigurationPropertyCollection configProperties;

		[Localizable(false)]
		static KeystoneSettingsConfigurationSection()
		{
			propKeyValue = new ConfigurationProperty("ArrayOfEntry", typeof(KeyValueConfigurationCollection), null, ConfigurationPropertyOptions.IsRequired);
			configProperties = new ConfigurationPropertyCollection();
			configProperties.Add(propKeyValue);
		}

		[ConfigurationProperty("ArrayOfEntry")]
		[Localizable(false)]
		public KeyValueConfigurationCollection Values
		{
			get { return (KeyValueConfigurationCollection) base[propKeyValue]; }
			set { base[propKeyValue] = value; }
		}
	}

	public class AppPersistantStore : IAppPersistantStore
	{
		/// <summary>
		/// Section name to section, filled by InitializeConfigSections; the public setter lets
		/// callers replace the whole map after construction.
		/// </summary>
		private Dictionary<string, IConfigurationSection> _configSections;

		public Dictionary<string, IConfigurationSection> ConfigSections
		{
			get { return _configSections; }
			set { _configSections = value; }
		}

		/// <summary>
		/// Folder handed to every FileConfigurationSection; the parameterless constructor uses an
		/// empty string.
		/// </summary>
		private readonly string _path;


		public AppPersistantStore()
		{
			_configSections = new Dictionary<string, IConfigurationSection>();
			_path = string.Empty;
			InitializeConfigSections();
		}

		public AppPersistantStore(string path)
		{
			_configSections = new Dictionary<string, IConfigurationSection>();
			_path = path;
			InitializeConfigSections();
		}

		/// <summary>
		/// Shared lookup for all public accessors: an unknown name throws
		/// InvalidConfigurationSectionException, so even the Try methods throw rather than return
		/// false when the section itself is missing.
		/// </summary>
		private IConfigurationSection GetConfigurationSection(string sectionName)
		{
			IConfigurationSection theSection;
			if (_configSections.ContainsKey(sectionName))
			{
				theSection = _configSections[sectionName];
			}
			else
			{
				throw new InvalidConfigurationSectionException(
					"The configuration section '" + sectionName + "' that was requested is not a valid AppSettings section");
			}
			return theSection;
		}

		[Localizable(false)]
		private void InitializeConfigSections()
		{
      Trace.WriteLine("AppPersistantStore.InitializeConfigSections: begin");
			// Declared outside the try so the SqlException handler can put server, database and
			// user name (not the password) in its message; they are still null if the failure came
			// before they were read.
			string dbName = null;
			string dbUserName = null;
			string dbPassword = null;
			string dbServer = null;

			try
			{
				Trace.WriteLine("AppPersistantStore.InitializeConfigSections: before FileConfigurationSection");
				var cSection = new FileConfigurationSection("LocalConfig", ConfigurationSectionType.ConfigFile, _path);
				Trace.WriteLine("AppPersistantStore.InitializeConfigSections: before csection.ReadConfigValues");
				cSection.ReadConfigValues();

				// A value that is not an integer throws FormatException, which the generic catch
				// wraps. A retry count of 0 skips the loop and goes straight to the final Open
				// call.
				var nReadCfgsMaxAttempts = Convert.ToInt32(cSection.Values["DatabaseReadConfigValueRetries"]);
				var nReadCfgSleepInterval_millisec = Convert.ToInt32(cSection.Values["DatabaseReadConfigValueTimeBetweenAttempts_millisec"]);
				dbName = cSection.Values["SystemDB_Database"];
        // User name and password are kept encrypted in the local file and decrypted here; server
        // and database are read as stored.
        dbUserName = RijndaelEncrypt.DecryptString(cSection.Values["SystemDB_UserName"]);
        dbPassword = RijndaelEncrypt.DecryptString(cSection.Values["SystemDB_Password"]);
        dbServer = cSection.Values["SystemDB_Server"];

        string connectString = SqlConnectionInfo.CreateConnectionString(dbServer, dbName, dbUserName, dbPassword);
        using (var conn = new SqlConnection(connectString))
        {
          using (var command = new SqlCommand("ID_GetAllConfigSections", conn))
          {
            command.CommandType = CommandType.StoredProcedure;
            int thisAttemptCount = 0;
            bool readCfgsSucceeded = false;
            while (!readCfgsSucceeded && thisAttemptCount < nReadCfgsMaxAttempts) // Only while connection limit isn't hit + readCfgsSucceeded is false.
            {
              try
              {
                Trace.WriteLine("AppPersistantStore.InitializeConfigSections: before sqlconn.Open");
                // Only Open is retried; the procedure runs once after the loop. Example: with 3
                // retries and 500 ms, three failures spend about 1.5 s sleeping before the final
                // attempt.
                conn.Open();
                readCfgsSucceeded = true; // Overwrite readCfgsSucceeded with a 'Yay!' if SQL login success.
              }
              catch
              {
                thisAttemptCount++;
                AppContext.One.Logger.Log(string.Format("Unable to open connection to SQL server. Attempt {0} of {1}", thisAttemptCount, nReadCfgsMaxAttempts));
                Thread.Sleep(nReadCfgSleepInterval_millisec);
              }
            }
            // If every retry failed, this Open is not caught locally, so its SqlException reaches
            // the outer handler and becomes AppSettingsInitializationException.
            if (readCfgsSucceeded == false) // Last (re)attempt to actually get anything.
              conn.Open();
            if (thisAttemptCount > 0)
            {
              AppContext.One.Logger.Log("Connection to SQL server opened successfully");
            }

            Trace.WriteLine("AppPersistantStore.InitializeConfigSections: before command.ExecuteReader");
            using (var reader = command.ExecuteReader())
            {
              _configSections.Clear();

              IConfigurationSection configSection = null;
              var sectionName = string.Empty;
              var sectionTypeStr = string.Empty;
              ConfigurationSectionType sectionType = ConfigurationSectionType.Database;

              int sectionNameColumn = reader.GetOrdinal("name");
              int sectionTypeColumn = reader.GetOrdinal("type");

              while (reader.Read())
              {
                sectionName = reader.IsDBNull(sectionNameColumn) ? string.Empty : reader.GetString(sectionNameColumn);
                sectionTypeStr = reader.IsDBNull(sectionTypeColumn) ? string.Empty : reader.GetString(sectionTypeColumn);

                // Empty type text is treated as Unknown and the row is skipped. Enum.Parse is
                // case-sensitive and throws on unknown type text. This ends initialization through
                // the outer catch.
                sectionType = sectionTypeStr == string.Empty
                  ? ConfigurationSectionType.Unknown
                  : (ConfigurationSectionType) Enum.Parse(typeof (ConfigurationSectionType), sectionTypeStr);

                // Rows with an empty name or an Unknown type are ignored. For example
                // ("LocalConfig", "ConfigFile") reuses cSection, while ("Reports", "Database")
                // creates a DatabaseConfigurationSection.
                if (sectionName != string.Empty && sectionTypeStr != string.Empty && sectionType != ConfigurationSectionType.Unknown)
                {
                  if (sectionType == ConfigurationSectionType.ConfigFile)
                  {
                    // Reuses the instance whose values were already read above instead of creating
                    // a new one.
                    if (sectionName == cSection.Name)
                    {
                      configSection = cSection;
                    }
                    else
                    {
                      configSection = new FileConfigurationSection(sectionName, sectionType, _path);
                    }
                  }
                  else if (sectionType == ConfigurationSectionType.Database)
                  {
                    configSection = new DatabaseConfigurationSection(sectionName, sectionType);
                  }

                  // When the procedure returns a name twice, the first section is kept and later
                  // ones are dropped.
                  if (!_configSections.ContainsKey(configSection.Name))
                  {
                    _configSections.Add(configSection.Name, configSection);
                  }
                }
              }
            }
          }
        }
        Trace.WriteLine("AppPersistantStore.InitializeConfigSections: completed");
      }
			catch (SqlException sqlEx)
      {
        throw new AppSettingsInitializationException(
					sqlEx, "AppSettings SQL initialization error for {0};{1};{2}: {3}", dbServer, dbName, dbUserName, sqlEx.Message );
			}
			catch (Exception ex)
			{
				throw new AppSettingsInitializationException(ex, "AppSettings initialization error: {0}", ex.Message);
			}
		}

		/// <summary>
		/// Throws InvalidConfigurationValueException when the key is missing in an existing
		/// section.
		/// </summary>
		public string GetConfigValue([Localizable(false)] string configValue, string sectionName)
		{
			string theStringToReturn;

			IConfigurationSection theSection = GetConfigurationSection(sectionName);

			if (theSection.Values.ContainsKey(configValue))
			{
				theStringToReturn = theSection.Values[configValue];
			}
			else
			{
				throw new InvalidConfigurationValueException(
					"The configuration value '" + configValue + "', requested from configuration section '" +
					sectionName + "' was not found");
			}

			return theStringToReturn;
		}

		public bool TryGetConfigValue(string configValue, string sectionName, out string returnedValue)
		{
			IConfigurationSection theSection = GetConfigurationSection(sectionName);

			if (theSection.Values.ContainsKey(configValue))
			{
				returnedValue = theSection.Values[configValue];
				return true;
			}
			else
			{
				returnedValue = null;
				return false;
			}
		}

		/// <summary>
		/// Looks in DerivedValues, a store separate from Values; AppSettingsBase uses it to cache
		/// connection info objects.
		/// </summary>
		public bool TryGetDerivedValue(string configValue, string sectionName, out object ReturnedValue)
		{
			IConfigurationSection theSection = GetConfigurationSection(sectionName);

			bool theBoolToReturn = false;

			if (theSection.DerivedValues.Contains(configValue))
			{
				ReturnedValue = theSection.DerivedValues[configValue];
				theBoolToReturn = true;
			}
			else
			{
				ReturnedValue = null;
				theBoolToReturn = false;
			}

			return theBoolToReturn;
		}

		/// <summary>
		/// A missing key is added with an empty value first so the comparison below has an entry to
		/// read. WriteConfigValues runs only on a change: writing "5" over "5" does nothing, and
		/// writing "" to a new key adds it in memory without calling it.
		/// </summary>
		public void WriteConfigValue(string sectionName, [Localizable(false)] string configValue_Name, string configValue_Value)
		{
			IConfigurationSection theSection = GetConfigurationSection(sectionName);

			if (!theSection.Values.ContainsKey(configValue_Name))
				theSection.Values.Add(configValue_Name, String.Empty);

			if (theSection.Values[configValue_Name] != configValue_Value)
			{
				theSection.Values[configValue_Name] = configValue_Value;
				theSection.WriteConfigValues();
			}
		}

		/// <summary>
		/// Sets the object in memory only; this method does not call WriteConfigValues, and an
		/// existing entry is replaced.
		/// </summary>
		public void WriteDerivedValue(string sectionName, string configValue_Name, object configValue_Value)
		{
			IConfigurationSection theSection = GetConfigurationSection(sectionName);

			if (!theSection.DerivedValues.Contains(configValue_Name))
				theSection.DerivedValues.Add(configValue_Name, null);

			theSection.DerivedValues[configValue_Name] = configValue_Value;
		}
	}
}
