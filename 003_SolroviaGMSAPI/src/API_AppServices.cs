/*
 * Static hooks that give one environment-info provider to both the GMS monitor and the database
 * connection, and release the monitor at shutdown.
 */
using System.Resources;
using GMSMonitor;
using Solrovia.DataAccess;

namespace Solrovia.GMS_API
{
    public class API_AppServices
    {
        /// <summary>
        /// Empty body, so calling it has no effect.
        /// </summary>
        public static void Initialize()
        {
        }

        public static void Release()
        {
            GMSMonitor.Release();
        }

        public static void SetGmsEnvironmentInfoProvider(IGmsEnvironmentInfoProvider provider)
        {
            GMSMonitor.SetGmsEnvironmentInfoProvider(provider);
            Database.Connection.SetGmsEnvironmentInfoProvider(provider);
        }
    }
}
