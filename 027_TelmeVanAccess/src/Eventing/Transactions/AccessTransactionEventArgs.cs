/*
 * Carries a compressed transaction event to event handlers. It is assigned once in the constructor
 * and has only a private setter.
 */
namespace TelmeVan.Access.Eventing.Transactions
{
    using System;

    [Serializable]
    public class AccessTransactionEventArgs : EventArgs
    {
        /// <summary>
        /// Gets the access event.
        /// </summary>
        public AccessTransactionCompressedEvent Event { get; private set; }

        public AccessTransactionEventArgs(AccessTransactionCompressedEvent e)
        {
            this.Event = e;
        }
    }
}
