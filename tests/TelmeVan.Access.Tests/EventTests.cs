using System.Collections.Generic;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using Xunit;

namespace TelmeVan.Access.Tests
{
    /// <summary>Event clients of the access event services stand-in.</summary>
    [Collection("AccessServices")]
    public class EventTests
    {
        private readonly AccessServicesFixture _services;

        public EventTests(AccessServicesFixture services)
        {
            _services = services;
        }

        /// <summary>
        /// Builds a monitor point status reply with empty reply data, wrapped in the filter fields
        /// the service matches subscriptions against.
        /// </summary>
        private static AccessHardwareStatusFilterFields MonitorPointStatus(short panel, short monitorPoint)
        {
            var reply = new SCPReply(panel, MercurySCPReplyType.MercSCPReplySrMp, new SCPReplySrMonitorPoint());
            return new AccessHardwareStatusFilterFields(reply, 1, 1, panel, monitorPoint);
        }

        /// <summary>
        /// A client subscribed to one panel's monitor point statuses receives the status of that
        /// panel that another client notifies, and not one of another panel or of another reply type.
        /// </summary>
        [Fact]
        public void HardwareStatusClientReceivesTheStatusItsFilterTakesAndNoOther()
        {
            var received = new List<AccessHardwareStatusEvent>();
            // Two separate connections: one only receives and one only sends, so a delivery proves
            // the service routed the status between clients.
            var subscriber = new BunchCommandsEventClient(_services.Url("AccessEventServices"));
            var notifier = new BunchCommandsEventClient(_services.Url("AccessEventServices"));
            subscriber.Connect(true);
            notifier.Connect(true);
            subscriber.HardwareStatusEventReceived += (sender, args, statusEvent) => { lock (received) received.Add(statusEvent); };
            // The spec holds both a panel and a reply type, and a status must match both to pass.
            var spec = new AccessHardwareStatusFilterSpec();
            spec.AddPanelID(5);
            spec.AddReplyType(MercurySCPReplyType.MercSCPReplySrMp);
            subscriber.SubscribeToHardwareStatusEvents(spec);

            // Panel 6 matches the reply type but not the panel, so it is filtered out.
            notifier.NotifyHardwareStatusEvent(MonitorPointStatus(6, 1));
            // Panel 5 but a control point reply type, so the type filter rejects it.
            notifier.NotifyHardwareStatusEvent(new AccessHardwareStatusFilterFields(
                new SCPReply(5, MercurySCPReplyType.MercSCPReplySrCp, new SCPReplySrControlPoint()), 1, 1, 5, 1));
            // The one status that matches both panel 5 and the monitor point type.
            notifier.NotifyHardwareStatusEvent(MonitorPointStatus(5, 2));

            var only = Assert.Single(received);
            Assert.Equal(5, only.Reply.PanelNumber);
            Assert.Equal(MercurySCPReplyType.MercSCPReplySrMp, only.ReplyType);
            Assert.IsType<SCPReplySrMonitorPoint>(only.Reply.ReplyData);

            // After unsubscribing, a status that passed the filter before must no longer arrive,
            // so the count stays at one.
            subscriber.UnsubscribeToHardwareStatusEvents();
            notifier.NotifyHardwareStatusEvent(MonitorPointStatus(5, 3));
            Assert.Single(received);
            subscriber.Disconnect(false);
            notifier.Disconnect(false);
        }

        /// <summary>
        /// A client that leaves the SQL connection updates receives none after, and still receives
        /// the elevator floor updates it subscribed to.
        /// </summary>
        [Fact]
        public void LeavingTheSqlConnectionUpdatesKeepsTheElevatorFloorUpdates()
        {
            var received = new List<string>();
            var client = new BunchCommandsEventClient(_services.Url("AccessEventServices"));
            client.Connect(true);
            client.ElevatorFloorUpdateEventReceived += (sender, args) => { lock (received) received.Add("floor " + args.Event.PointID); };
            client.SqlConnectionUpdateEventReceived += (sender, args) => { lock (received) received.Add("sql " + args.Event.HasConnection); };
            client.SubscribeToElevatorFloorUpdateEvents();
            client.SubscribeToSqlConnectionUpdateEvents();

            // Only the SQL subscription is dropped, so the SQL notification below is not delivered
            // while the floor notification still is.
            client.UnsubscribeToSqlConnectionUpdateEvents();
            client.NotifySqlConnectionUpdateEvent(false);
            client.NotifyElevatorFloorUpdateEvent(4, true);

            Assert.Equal(new[] { "floor 4" }, received);
            client.Disconnect(false);
        }
    }
}
