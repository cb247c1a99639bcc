/*
 * Returns message strings by key from one ResourceManager, created on first use of the class and
 * shared by every property.
 */
using System.Resources;
using System.Reflection;

namespace TelmeVan
{
    internal static class MessageConstants
    {
        private const string ResFile = "TelmeVan.MessageResource";
        private const string ResAssembly = "TelmeVan";

        /// <summary>
        /// A failed assembly load here makes every property throw.
        /// </summary>
        static readonly ResourceManager _Manager = new ResourceManager(ResFile, Assembly.Load(ResAssembly));

        public static string ServicesUnavailable { get { return _Manager.GetString("ServicesUnavailable"); } }

        public static string FailedToConnect { get { return _Manager.GetString("FailedToConnect"); } }

        public static string WindowsServiceName { get { return _Manager.GetString("WindowsServiceName"); } }
    }
}
