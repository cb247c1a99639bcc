/*
 * An access event client whose parameterless constructor takes its URL from the shared app
 * settings, and whose HandleEvent override does nothing with the compressed transaction events it
 * receives.
 */
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.Transactions;
using static TelmeVan.AppContext;
using TelmeVan.Services;

namespace TelmeVan.Access.Common.Clients
{
    public class BunchCommandsEventClient : AccessEventClientBase
    {
        public BunchCommandsEventClient()
            : this(One.Settings.AccessEventServicesUrl)
        {
        }

        public BunchCommandsEventClient(ServicesUrl url)
            : base(url)
        {
        }

        public override void HandleEvent(AccessTransactionCompressedEvent e)
        {
        }
    }
}
