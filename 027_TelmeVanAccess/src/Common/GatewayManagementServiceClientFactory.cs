/*
 * Supplies one shared factory for gateway-management service clients. It reads the service URL
 * from application settings and builds each client from a named endpoint configuration and the
 * resolved address.
 */
using System;
using TelmeVan.Access.Common.GatewayManagement;

namespace TelmeVan.Access.Common
{
    public class GatewayManagementServiceClientFactory : ServiceClientFactory<IGatewayManagementService, GatewayManagementServiceClient>
    {
        /// <summary>
        /// Lazy with its default thread-safe mode creates the instance once, on the first read of
        /// One.
        /// </summary>
        private static readonly Lazy<GatewayManagementServiceClientFactory> Instance = new Lazy<GatewayManagementServiceClientFactory>(() => new GatewayManagementServiceClientFactory());

        public static GatewayManagementServiceClientFactory One
        {
            get { return Instance.Value; }
        }

        private GatewayManagementServiceClientFactory()
        {
        }

        protected override string GetServiceUrlFromAppContextOneSettings()
        {
            return AppContext.One.Settings.GatewayManagementServiceUrl;
        }

        /// <summary>
        /// The string names the client endpoint configuration used together with the given address.
        /// </summary>
        protected override GatewayManagementServiceClient CreateNewServiceClient(System.ServiceModel.EndpointAddress endpointAddress)
        {
            return new GatewayManagementServiceClient("NetTcpBinding_IGatewayManagement", endpointAddress);
        }
    }
}
