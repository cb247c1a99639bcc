/*
 * Supplies one shared factory for duplex change-notification clients. It takes the service URL
 * from application settings and builds each client with a callback InstanceContext and a named
 * endpoint configuration.
 */
using System;
using TelmeVan.Access.Common.ChangeNotification;

namespace TelmeVan.Access.Common
{
    public class ChangeNotificationServiceClientFactory : ServiceClientFactoryWithCallback<IChangeNotificationService, ChangeNotificationServiceClient>
    {
        /// <summary>
        /// Lazy with its default thread-safe mode builds the single instance on the first read of
        /// One.
        /// </summary>
        private static readonly Lazy<ChangeNotificationServiceClientFactory> Instance
            = new Lazy<ChangeNotificationServiceClientFactory>(() => new ChangeNotificationServiceClientFactory());

        public static ChangeNotificationServiceClientFactory One
        {
            get { return Instance.Value; }
        }

        private ChangeNotificationServiceClientFactory()
        {
        }
        
        protected override string GetServiceUrlFromAppContextOneSettings()
        {
            return AppContext.One.Settings.ChangeNotificationServiceUrl;
        }

        /// <summary>
        /// The string names the client endpoint configuration; the address given here is passed to
        /// the client together with it.
        /// </summary>
        protected override ChangeNotificationServiceClient CreateNewServiceClient(System.ServiceModel.InstanceContext callback, System.ServiceModel.EndpointAddress endpointAddress)
        {
            return new ChangeNotificationServiceClient(callback, "NetTcpBinding_IChangeNotification", endpointAddress);
        }
    }
}
