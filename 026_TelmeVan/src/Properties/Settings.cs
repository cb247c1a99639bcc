/*
 * Exposes two application-scoped connection strings through one shared synchronized instance. Each
 * getter reads its value from the settings base by key, and the attribute default is used when the
 * configuration file sets no value.
 */
namespace TelmeVan.Properties
{
    /// <summary>The application settings of the TelmeVan assembly: the default connection strings of the data contexts.</summary>
    public sealed class Settings : System.Configuration.ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized wraps the instance so that access from several threads is serialized, and
        /// Default hands this same wrapped instance to every caller.
        /// </summary>
        private static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default { get { return defaultInstance; } }

        /// <summary>
        /// The indexer key must match the property name, because that name is how the settings base
        /// finds the stored value.
        /// </summary>
        [System.Configuration.ApplicationScopedSetting]
        [System.Configuration.SpecialSetting(System.Configuration.SpecialSetting.ConnectionString)]
        [System.Configuration.DefaultSettingValue("Data Source=localhost;Initial Catalog=CardHolders;Integrated Security=True")]
        public string CardHoldersConnectionString { get { return (string)this["CardHoldersConnectionString"]; } }

        [System.Configuration.ApplicationScopedSetting]
        [System.Configuration.SpecialSetting(System.Configuration.SpecialSetting.ConnectionString)]
        [System.Configuration.DefaultSettingValue("Data Source=localhost;Initial Catalog=PremiSys;Integrated Security=True")]
        public string PremiSysConnectionString { get { return (string)this["PremiSysConnectionString"]; } }
    }
}
