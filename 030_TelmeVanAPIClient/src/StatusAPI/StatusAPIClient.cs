/*
 * Passes each StatusAPI operation unchanged to the channel that DuplexClientBase opens. Status
 * messages pushed by the service arrive on the callback instance given to the constructor, not as
 * return values.
 */
namespace TelmeVan.APIClient.StatusAPI
{
    using System.ServiceModel;

    /// <summary>
    /// Duplex client of the StatusAPI: status messages come back through the callback of its
    /// instance context.
    /// </summary>
    public partial class StatusAPIClient : DuplexClientBase<IStatusAPI>, IStatusAPI
    {
        public StatusAPIClient(InstanceContext callbackInstance, string endpointConfigurationName, EndpointAddress remoteAddress)
            : base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }

        public void StatusEvent(string authUserName, string password, StatusEventArgs statusEvent1)
        {
            base.Channel.StatusEvent(authUserName, password, statusEvent1);
        }

        /// <summary>
        /// Returns the service's answer as it is; the client keeps no record of whether it is
        /// subscribed.
        /// </summary>
        public bool Subscribe(string authUserName, string password)
        {
            return base.Channel.Subscribe(authUserName, password);
        }

        /// <summary>
        /// Takes no credentials, unlike Subscribe.
        /// </summary>
        public bool Unsubscribe()
        {
            return base.Channel.Unsubscribe();
        }
    }
}
