/*
 * Receives SCP transactions from a subscription and exposes an IgnoreSpecialCases flag.
 */
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.Access.Common.Services
{
    public interface IAccessTransactionConsumer
    {
        void HandleTransaction(SCPReplyTransaction transaction);
        bool IgnoreSpecialCases { get; }
    }
}
