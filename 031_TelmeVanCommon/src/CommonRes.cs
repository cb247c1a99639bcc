/*
 * Hands out the localized strings of TelmeVan.Common. Each property looks up the resource whose
 * key is the property's own name, through one lazily made ResourceManager, in Culture.
 */
namespace TelmeVan.Common
{
    /// <summary>The strings of TelmeVan.Common (CommonRes.resx): messages and the display names of the CardHolders columns.</summary>
    public class CommonRes
    {
        private static global::System.Resources.ResourceManager resourceMan;

        public static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // The manager is made on first use and kept for the process. The check takes no
                // lock, so two threads arriving together may each build one, and the last
                // assignment stays.
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("TelmeVan.Common.CommonRes", typeof(CommonRes).Assembly);
                return resourceMan;
            }
        }

        /// <summary>
        /// While this is null, ResourceManager.GetString uses the current thread's UI culture.
        /// </summary>
        public static global::System.Globalization.CultureInfo Culture { get; set; }

        /// <summary>
        /// A key absent from the resources gives null rather than an exception.
        /// </summary>
        public static string Cannot_create_folder { get { return ResourceManager.GetString("Cannot_create_folder", Culture); } }

        public static string IDGroupProvider_IsUserSecurityAdministrator_Security_Administrator { get { return ResourceManager.GetString("IDGroupProvider_IsUserSecurityAdministrator_Security_Administrator", Culture); } }

        public static string Initializing { get { return ResourceManager.GetString("Initializing", Culture); } }

        public static string MemoryInsufficientHeader { get { return ResourceManager.GetString("MemoryInsufficientHeader", Culture); } }

        public static string Unable_to_create_folder__ { get { return ResourceManager.GetString("Unable_to_create_folder__", Culture); } }

        public static string _0__of__1______Transferred__2_____3____4__ { get { return ResourceManager.GetString("_0__of__1______Transferred__2_____3____4__", Culture); } }
    }
}
