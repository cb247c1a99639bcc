/*
 * Listener receiving compressed transaction events, identified by a string ID.
 */
namespace TelmeVan.Access.Eventing.Transactions
{
    public interface IAccessTransactionEventListener
    {
        void HandleEvent(AccessTransactionCompressedEvent e);
        string ID {get;}
    }

}
