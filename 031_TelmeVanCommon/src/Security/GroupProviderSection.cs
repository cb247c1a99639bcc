using System.Configuration;

namespace TelmeVan.Common.Security
{
    /// <summary>
    /// Configuration for the group provider.
    /// </summary>
    public class GroupProviderSection : ConfigurationSection
    {
        /// <summary>
        /// Element and attribute names as they appear in the configuration file.
        /// </summary>
        private const string PROVIDERS = "providers";
        private const string DEFAULT_PROVIDER = "defaultProvider";
        /// <summary>
        /// Must match the DefaultValue string on DefaultProvider, since attribute arguments cannot
        /// use this constant in its place.
        /// </summary>
        private const string DEFAULT = "IDGroupProvider";

        #region configuration properties

        /// <summary>
        /// Gets the provider settings collection.
        /// </summary>
        [ConfigurationProperty(PROVIDERS)]
        public ProviderSettingsCollection Providers
        {
            get
            {
                return (ProviderSettingsCollection)this[PROVIDERS];
            }
        }

        /// <summary>
        /// Gets or sets the name of the default provider.
        /// </summary>
        [StringValidator(MinLength = 1), ConfigurationProperty(DEFAULT_PROVIDER, DefaultValue = "IDGroupProvider")]
        public string DefaultProvider
        {
            get
            {
                return (string)this[DEFAULT_PROVIDER];
            }

            set
            {
                this[DEFAULT_PROVIDER] = value;
            }
        }

        #endregion
    }
}
