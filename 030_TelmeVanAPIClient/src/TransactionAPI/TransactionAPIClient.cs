/*
 * Forwards each TransactionAPI operation straight to the duplex channel, adding nothing of its
 * own. Transactions the service pushes reach the callback instance handed to the constructor.
 */
namespace TelmeVan.APIClient.TransactionAPI
{
    using System.ServiceModel;

    /// <summary>
    /// Duplex client of the TransactionAPI: transactions come back through the callback of its
    /// instance context.
    /// </summary>
    public partial class TransactionAPIClient : DuplexClientBase<ITransactionAPI>, ITransactionAPI
    {
        /// <summary>
        /// The endpoint name picks a configured binding, and remoteAddress sets the address to use
        /// with it. The callback instance must implement the service's callback contract.
        /// </summary>
        public TransactionAPIClient(InstanceContext callbackInstance, string endpointConfigurationName, EndpointAddress remoteAddress)
            : base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }

        /// <summary>
        /// Passes the seven values of a transaction as separate arguments after the credentials, in
        /// the same order as TransactionDetails declares its members.
        /// </summary>
        public void TransactionEvent(string authUserName, string password, long transactionId, short transactionTypeId, short sourceTypeId, short transactionCode, long cardNumber, System.DateTime transactionTime, System.DateTime gmtTime)
        {
            base.Channel.TransactionEvent(authUserName, password, transactionId, transactionTypeId, sourceTypeId, transactionCode, cardNumber, transactionTime, gmtTime);
        }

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
