using System;
using System.ServiceModel;
using TelmeVan.WcfClient.CornwallService;

namespace TelmeVan.WcfClient
{
    /// <summary>Makes the clients of the PremiSys server's services.</summary>
    public static class ServiceClientHelper
    {
        /// <summary>
        /// The ENGAGE service's client. The service is reached beside the PremiSys service, as the
        /// dashboard is: "CornwallService" in the folder of the PremiSysWcfServiceURL setting (the
        /// code base names no other address).
        /// </summary>
        public static CornwallServiceClient GetCornwallServiceClient()
        {
            var url = AppContext.One.Settings.PremiSysWcfServiceURL;
            var index = url.LastIndexOf('/');
            if (index > 0)
            {
                url = url.Substring(0, index + 1);
            }
            return new CornwallServiceClient(new BasicHttpBinding { MaxReceivedMessageSize = int.MaxValue },
                new EndpointAddress(new Uri(new Uri(url), "CornwallService")));
        }
    }
}
