/*
 * Session keys for the three subscription filter spec kinds; the transaction key's text differs
 * from its constant's name.
 */
namespace TelmeVan.Access.Eventing
{
	public static class AccessSessionKeyName
	{
		public const string TransactionSubscriptionFilterSpec = "AccessTransactionSubscriptionFilterSpec";
		public const string HardwareStatusSubscriptionFilterSpec = "HardwareStatusSubscriptionFilterSpec";
		public const string PhotoRecallSubscriptionFilterSpec = "PhotoRecallSubscriptionFilterSpec";
	}
}
