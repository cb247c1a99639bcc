/*
 * Builds the WCF client for the action API. The service address is read from configuration once
 * per process, and the client uses a named endpoint configuration that checks the service
 * certificate against a fixed DNS identity.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Security;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.ActionApiClient;
using TelmeVan.Common.Security;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandEngageHelper
    {
        internal const string ActionApiEndpoint = "netTcpEndpoint_ActionAPI";
        private static string _actionApiUrl;

        public static string ActionApiUrl()
        {
            // The null check caches the first result, including an empty string when the setting
            // is blank, so a later configuration change is not picked up.
            if (_actionApiUrl == null)
            {
                var configUrl = ConfigValue.ReadValue("ActionAPIServiceURL", string.Empty);
                // A fixed path suffix is appended directly to the configured base URL, so the base
                // must end with its own separator.
                _actionApiUrl = !string.IsNullOrEmpty(configUrl) ? $"{configUrl}iOBn5EMPzs" : string.Empty;
            }

            return _actionApiUrl;
        }

		public static ActionAPIClient GetActionApiClient()
		{
			var client = new ActionAPIClient(ActionApiEndpoint, new EndpointAddress(new Uri(ActionApiUrl()), EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT")));
			// PeerOrChainTrust accepts the service certificate if it is in the trusted people
			// store or chains to a trusted root. Callers own and dispose the returned client.
			client.ClientCredentials.ServiceCertificate.Authentication.CertificateValidationMode = X509CertificateValidationMode.PeerOrChainTrust;
			return client;
		}
    }
}
