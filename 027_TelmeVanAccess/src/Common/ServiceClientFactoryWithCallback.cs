/*
 * Performs the same cached-channel checkout as the plain factory, but for duplex WCF services
 * whose channels need a callback object held in an InstanceContext. Checked-out channels get a
 * callback that ignores every notification. GetServiceWithCallBack builds a fresh, uncached
 * channel bound to the caller's callback and the app's configured credentials. A credential change
 * or a faulted channel triggers a rebuild under one lock.
 */
using System;
using System.ServiceModel;
using PluginHost;
using PluginHost.Service;
using TelmeVan.Access.Common.ChangeNotification;

namespace TelmeVan.Access.Common
{
    public abstract class ServiceClientFactoryWithCallback< TI, TC>
        where TI : class
        where TC : ClientBase< TI>
    {
        public string ServiceUrl
        {
            private get;
            set;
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
                    // Cached channels use DoNothing, so change notifications arriving on them are
                    // dropped; callers that want notifications must use GetServiceWithCallBack.
                    this._channel = this.CreateNewServiceClient(username, password, new DoNothing());
                    this._channelUsername = username;
                    this._channelPassword = password;
                }

                if (((IClientChannel)this._channel).State == CommunicationState.Faulted)
                {
                    ((IClientChannel)this._channel).Abort();
                    this._channel = this.CreateNewServiceClient(username, password, new DoNothing());
                }
                // The Borrowed is built inside the lock, so it captures the channel this call set
                // or checked; Return does nothing on dispose, which leaves the channel cached.
                return new Borrowed<TI>(this._channel, Return);
            }
        }

        /// <summary>
        /// Each call creates a new channel that is never stored in _channel, so the factory keeps
        /// no reference to it and never reuses it.
        /// </summary>
        public TI GetServiceWithCallBack(IChangeNotificationServiceCallback callback)
        {
            return CreateNewServiceClient(TelmeVan.AppContext.One.Settings.ApiUsername, TelmeVan.AppContext.One.Settings.ApiPassword, callback);
        }

        private class DoNothing : IChangeNotificationServiceCallback
        {
            public void SendUpdateCallBack(ChangeNotificationType changeType, string details)
            {
            }
        }

        private void Return(TI obj)
        {
        }

        private TI CreateNewServiceClient(string username, string password, IChangeNotificationServiceCallback callback = null)
        {
            if (String.IsNullOrEmpty(ServiceUrl))
            {
                if (TelmeVan.AppContext.One.IsInitialized == true)
                {
                    this.ServiceUrl = GetServiceUrlFromAppContextOneSettings();
                }
            }


            var address = new EndpointAddress(new Uri(this.ServiceUrl), EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT"));
            // The InstanceContext holds the callback object that receives the service's calls back
            // to this client.
            var context = new InstanceContext(callback);
            var service = CreateNewServiceClient(context, address);

            // Service certificates are accepted when trusted by the peer store or by a valid
            // chain, and the endpoint expects the DNS identity given above.
            service.ClientCredentials.ServiceCertificate.Authentication
                .CertificateValidationMode = System.ServiceModel.Security.X509CertificateValidationMode.PeerOrChainTrust;

            service.ClientCredentials.UserName.UserName = username;
            service.ClientCredentials.UserName.Password = password;

            var client = service.ChannelFactory.CreateChannel(address);
            return client;
        }

        protected abstract string GetServiceUrlFromAppContextOneSettings();

        protected abstract TC CreateNewServiceClient(InstanceContext callback, EndpointAddress endpointAddress);
    }
}
