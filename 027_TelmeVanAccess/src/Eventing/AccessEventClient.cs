namespace TelmeVan.Access.Eventing
{
    using System.ComponentModel;
    using TelmeVan.Services;
    using TelmeVan.Access.Eventing.Transactions;
    using AppContext = TelmeVan.AppContext;

    /// <summary>
    /// Client of one consumer: it subscribes to the transactions of one filter and raises
    /// TransactionEventReceived for each event the service sends.
    /// </summary>
    public class AccessEventClient : AccessEventClientBase
    {
        public AccessEventClient()
            : this(AppContext.One.Settings.AccessEventServicesUrl)
        {
        }

        public AccessEventClient(ServicesUrl url)
            : base(url)
        {
        }

        public event AccessTransactionEventHandler TransactionEventReceived;

        public void SubscribeToTransactionEvents(AccessTransactionSubscriptionFilterSpec spec)
        {
            SubscribeToTransactionEvents_Protected(spec);
        }

        public void UnsubscribeToTransactionEvents()
        {
            UnsubscribeToTransactionEvents_Protected();
        }

        [Localizable(false)]
        public override void HandleEvent(AccessTransactionCompressedEvent e)
        {
            TransactionEventReceived?.Invoke(this, new AccessTransactionEventArgs(e));
        }
    }
}
