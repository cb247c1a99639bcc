namespace TelmeVan.APIClient.AlarmAckAPI
{
    using System.Runtime.Serialization;
    using System.ServiceModel;

    /// <summary>
    /// Duplex client of the AlarmAckAPI: alarm acknowledgement events come back through the
    /// callback of its instance context.
    /// </summary>
    public partial class AlarmAckAPIClient : DuplexClientBase<IAlarmAckAPI>, IAlarmAckAPI
    {
        public AlarmAckAPIClient(InstanceContext callbackInstance, string endpointConfigurationName, EndpointAddress remoteAddress)
            : base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }

        public void AlarmAckEvent(string authUserName, string password, AlarmAckEventArgs e)
        {
            base.Channel.AlarmAckEvent(authUserName, password, e);
        }

        public bool Subscribe(string authUserName, string password)
        {
            return base.Channel.Subscribe(authUserName, password);
        }

        public bool Unsubscribe()
        {
            return base.Channel.Unsubscribe();
        }
    }

    /// <summary>
    /// An alarm acknowledgement event. No caller reads a member of it, so what the service sends
    /// is kept in ExtensionData.
    /// </summary>
    [DataContract(Name = "AlarmAckEventArgs", Namespace = "http://schemas.datacontract.org/2004/07/TelmeVan.API.Objects")]
    public partial class AlarmAckEventArgs : IExtensibleDataObject
    {
        public ExtensionDataObject ExtensionData { get; set; }
    }
}
