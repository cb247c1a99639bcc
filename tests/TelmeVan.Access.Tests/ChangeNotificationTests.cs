using System;
using System.ServiceModel;
using System.Threading;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ChangeNotification;
using TelmeVan.AccessServices;
using Xunit;

namespace TelmeVan.Access.Tests
{
    /// <summary>The change notification clients and the change notification stand-in.</summary>
    public class ChangeNotificationTests : IChangeNotificationServiceCallback
    {
        private readonly ManualResetEventSlim _received = new ManualResetEventSlim();
        private Tuple<ChangeNotificationType, string> _update;

        public void SendUpdateCallBack(ChangeNotificationType changeType, string details)
        {
            _update = Tuple.Create(changeType, details);
            _received.Set();
        }

        /// <summary>
        /// A client checked out of the factory, pointed at the service by its ServiceUrl, reaches
        /// the service with a node update, and an update it sends comes back to a subscribed client.
        /// </summary>
        [Fact]
        public void UpdatesFromTheFactorysClientReachTheServiceAndTheSubscribedClients()
        {
            using (var service = new ChangeNotificationHost(0))
            {
                var subscriber = new ChangeNotificationServiceClient(new InstanceContext(this), "NetTcpBinding_IChangeNotification", new EndpointAddress(service.Url));
                subscriber.Subscribe();
                ChangeNotificationServiceClientFactory.One.ServiceUrl = service.Url;

                using (var sender = ChangeNotificationServiceClientFactory.One.CheckoutService("api", "secret"))
                {
                    sender.Value.SendNodeUpdate(ChangeType.Update, 9, 14);
                    sender.Value.SendUpdate(ChangeNotificationType.BuildingMode, "3");
                }

                Assert.Equal(Tuple.Create(ChangeType.Update, (short)9, (short)14), Assert.Single(service.NodeUpdates));
                Assert.True(_received.Wait(10000));
                Assert.Equal(Tuple.Create(ChangeNotificationType.BuildingMode, "3"), _update);
                subscriber.Unsubscribe();
                subscriber.Abort();
            }
        }

        /// <summary>
        /// A client that has left (its channel aborted) is dropped when its callback fails; the
        /// clients subscribed after it still receive the updates.
        /// </summary>
        [Fact]
        public void ClientsSubscribedAfterOneThatLeftStillReceiveTheUpdates()
        {
            using (var service = new ChangeNotificationHost(0))
            {
                var left = new ChangeNotificationServiceClient(new InstanceContext(this), "NetTcpBinding_IChangeNotification", new EndpointAddress(service.Url));
                left.Subscribe();
                left.Abort();
                var subscriber = new ChangeNotificationServiceClient(new InstanceContext(this), "NetTcpBinding_IChangeNotification", new EndpointAddress(service.Url));
                subscriber.Subscribe();

                subscriber.SendUpdate(ChangeNotificationType.BuildingMode, "4");

                Assert.True(_received.Wait(10000));
                Assert.Equal(Tuple.Create(ChangeNotificationType.BuildingMode, "4"), _update);
                subscriber.Abort();
            }
        }
    }
}
