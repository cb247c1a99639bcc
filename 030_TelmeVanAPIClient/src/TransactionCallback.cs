/*
 * Receives transaction events from the duplex transaction channel and passes each one, with its
 * timestamp, to the TransactionEvent subscribers, doing nothing when none are attached.
 */
using System;
using System.ServiceModel;
using TelmeVan.API.Objects;
using TelmeVan.APIClient.TransactionAPI;

namespace TelmeVan.APIClient
{
    public class TransactionCallback : ITransactionAPICallback
    {
        #region ITransactionAPICallback Members

        public void OnTransactionEvent(TransactionDetails transaction, DateTime timestamp)
        {
            // The local copy keeps a concurrent unsubscribe from nulling the delegate between the
            // check and the call.
            TransactionEventHandler handler = TransactionEvent;
            if (handler != null)
            {
                handler(transaction, timestamp);
            }
        }

        #endregion

        #region Events
        public event TransactionEventHandler TransactionEvent;
        #endregion
    }
}
