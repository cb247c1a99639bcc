/*
 * Transaction event handler signature, plus a callback that takes a single SCP reply transaction.
 */
namespace TelmeVan.Access.Eventing.Transactions
{
    public delegate void AccessTransactionEventHandler(object sender, AccessTransactionEventArgs args);
    public delegate void AccessTransactionHandler(Common.ReplyClasses.SCPReplyTransaction transaction);
}
