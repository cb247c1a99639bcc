/*
 * Callback signature taking one SCP reply transaction and returning nothing.
 */
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.Access.Eventing.Transactions
{
    public delegate void VoidTransactionSignatureHandler(SCPReplyTransaction transaction);
}
