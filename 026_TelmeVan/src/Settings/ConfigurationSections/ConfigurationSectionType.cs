/*
 * Where a section's values are kept; zero is Unspecified, the default.
 */
namespace TelmeVan.Settings.ConfigurationSections
{
    public enum ConfigurationSectionType
    {
        Unspecified = 0,
        Database = 1,
        ConfigFile = 2,
        Unknown = 3
    }
}
