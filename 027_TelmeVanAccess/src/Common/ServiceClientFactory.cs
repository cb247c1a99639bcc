/*
 * Hands out one cached WCF channel per factory instance, wrapped in Borrowed so callers can
 * dispose it in a using block. CheckoutService builds a channel on first use, when the credentials
 * differ from the cached ones, or when the cached channel is faulted; all of that runs under one
 * lock. Subclasses supply the service URL and the ClientBase whose ChannelFactory builds the
 * channel.
 */
using System;
using System.ServiceModel;
using System.ServiceModel.Security;
using PluginHost;
using PluginHost.Service;

namespace TelmeVan.Access.Common
{
	public abstract class ServiceClientFactory< TI, TC>
		where TI : class
		where TC : ClientBase< TI>
	{
		public string ServiceUrl
		{
			private get; set;
		}

        private readonly object _lock = new object();

        private TI _channel = null;
        private string _channelUsername = null;
        private string _channelPassword = null;
		public Borrowed< TI> CheckoutService()
		{
			return CheckoutService(TelmeVan.AppContext.One.Settings.ApiUsername, TelmeVan.AppContext.One.Settings.ApiPassword);
		}

        public Borrowed<TI> CheckoutService(string username, string password)
        {
            lock (this._lock)
            {
                if (this._channel == null || this._channelUsername != username || this._channelPassword != password)
                {
                    this._channel = this.CreateNewServiceClient(username, password);
                    this._channelUsername = username;
                    this._channelPassword = password;
                }

                // A cached channel can fault after earlier use; it is aborted and replaced with
                // one built on the same credentials, which stay stored unchanged.
                if (((IClientChannel)this._channel).State == CommunicationState.Faulted)
                {
                    ((IClientChannel)this._channel).Abort();
                    this._channel = this.CreateNewServiceClient(username, password);
                }
            }
            return new Borrowed<TI>(this._channel, Return);
        }

        /// <summary>
        /// Disposing the Borrowed does nothing here, so the channel stays cached and is reused by
        /// the next checkout.
        /// </summary>
        private void Return(TI obj)
        {
        }

        private TI CreateNewServiceClient(string username, string password)
        {
            // ServiceUrl is filled from settings only once the app context is initialized; if it
            // is still null or empty, the Uri constructor below throws.
            if (String.IsNullOrEmpty(this.ServiceUrl))
            {
                if (TelmeVan.AppContext.One.IsInitialized == true)
                {
                    this.ServiceUrl = GetServiceUrlFromAppContextOneSettings();
                }
            }
            

            var address = new EndpointAddress(new Uri(this.ServiceUrl), EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT"));
            var service = CreateNewServiceClient(address);
            
            service.ClientCredentials.ServiceCertificate.Authentication
                .CertificateValidationMode = X509CertificateValidationMode.PeerOrChainTrust;
            
            service.ClientCredentials.UserName.UserName = username;
            service.ClientCredentials.UserName.Password = password;

            var client = service.ChannelFactory.CreateChannel(address);
            return client;
        }

        protected abstract string GetServiceUrlFromAppContextOneSettings();
        
        protected abstract TC CreateNewServiceClient(EndpointAddress endpointAddress);
    }
}
