namespace TelmeVan.AccessUI.Properties
{
    /// <summary>
    /// The user settings of the access UI (Settings.settings).
    /// </summary>
    internal sealed partial class Settings : System.Configuration.ApplicationSettingsBase
    {
        private static readonly Settings defaultInstance =
            (Settings)System.Configuration.ApplicationSettingsBase.Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        /// <summary>
        /// The degrees a map icon turns on each rotate left or right.
        /// </summary>
        [System.Configuration.UserScopedSetting]
        [System.Configuration.DefaultSettingValue("90")]
        public int MapIconRotationStep
        {
            get { return (int)this["MapIconRotationStep"]; }
            set { this["MapIconRotationStep"] = value; }
        }
    }
}
