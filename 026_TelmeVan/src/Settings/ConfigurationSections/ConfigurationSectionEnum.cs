/*
 * String constants naming the two configuration sections, local and system.
 */
namespace TelmeVan.Settings.ConfigurationSections
{
    public static class ConfigurationSectionEnum
    {
        public const string LocalConfig = "LocalConfig";
        public const string SystemConfig = "SystemConfig";
    }
}
