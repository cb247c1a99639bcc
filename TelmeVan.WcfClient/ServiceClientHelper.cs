using System;
using System.ServiceModel;
using System.ServiceModel.Channels;
using TelmeVan.WcfClient.CornwallService;

namespace TelmeVan.WcfClient
{
    /// <summary>Makes the clients of the PremiSys server's services.</summary>
    public static class ServiceClientHelper
    {
        /// <summary>The ENGAGE service's client, on the CornwallServiceURL setting.</summary>
        public static CornwallServiceClient GetCornwallServiceClient()
        {
            return new CornwallServiceClient(CreateNetTcpBinding(), new EndpointAddress(AppContext.One.Settings.CornwallServiceURL));
        }

        /// <summary>The binding of the server's net.tcp services, with quotas for large lists and files.</summary>
        internal static Binding CreateNetTcpBinding()
        {
            var binding = new NetTcpBinding(SecurityMode.None)
            {
                MaxReceivedMessageSize = int.MaxValue,
                MaxBufferSize = int.MaxValue,
            };
            binding.ReaderQuotas.MaxArrayLength = int.MaxValue;
            binding.ReaderQuotas.MaxStringContentLength = int.MaxValue;
            return binding;
        }
    }
}
