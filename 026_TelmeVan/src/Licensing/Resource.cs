/*
 * Gives typed access to the licensing strings stored in the assembly's embedded
 * TelmeVan.Licensing.Resource resources. Every property looks up its string by the same name
 * through one shared ResourceManager, in the culture held by Culture.
 */
namespace TelmeVan.Licensing
{
    /// <summary>The strings of the licensing classes (Licensing/Resource.resx).</summary>
    internal class Resource
    {
        private static System.Resources.ResourceManager resourceMan;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // The manager is created the first time any string is read, and that same instance
                // is kept for every later read.
                if (resourceMan == null)
                    resourceMan = new System.Resources.ResourceManager("TelmeVan.Licensing.Resource", typeof(Resource).Assembly);
                return resourceMan;
            }
        }

        /// <summary>
        /// When Culture is null, GetString uses the thread's current UI culture; setting it
        /// switches every property below.
        /// </summary>
        internal static System.Globalization.CultureInfo Culture { get; set; }

        /// <summary>
        /// GetString returns null when no resources for the culture, or for any culture it falls
        /// back to, hold this name.
        /// </summary>
        internal static string Activation { get { return ResourceManager.GetString("Activation", Culture); } }

        internal static string ActivationSuccess { get { return ResourceManager.GetString("ActivationSuccess", Culture); } }

        internal static string ExprLicenseError { get { return ResourceManager.GetString("ExprLicenseError", Culture); } }

        internal static string LicenseError { get { return ResourceManager.GetString("LicenseError", Culture); } }

        internal static string LicenseFileExprIDLevelInvalid { get { return ResourceManager.GetString("LicenseFileExprIDLevelInvalid", Culture); } }

        internal static string LicenseFilePremiSysLevelInvalid { get { return ResourceManager.GetString("LicenseFilePremiSysLevelInvalid", Culture); } }

        internal static string PremLicenseError { get { return ResourceManager.GetString("PremLicenseError", Culture); } }

        internal static string ScreenDesigns_UpgradeToBadging { get { return ResourceManager.GetString("ScreenDesigns_UpgradeToBadging", Culture); } }

        internal static string ScreenDesigns_UpgradeToPremiSys { get { return ResourceManager.GetString("ScreenDesigns_UpgradeToPremiSys", Culture); } }

        internal static string TelmeVanLicenseError { get { return ResourceManager.GetString("TelmeVanLicenseError", Culture); } }

        internal static string TelmeVanLicenseMissed { get { return ResourceManager.GetString("TelmeVanLicenseMissed", Culture); } }

        /// <summary>
        /// The key matches the property name, like every accessor here, so renaming a resource
        /// entry means renaming its property too.
        /// </summary>
        internal static string TelmeVanProductVersionInvalid { get { return ResourceManager.GetString("TelmeVanProductVersionInvalid", Culture); } }
    }
}
