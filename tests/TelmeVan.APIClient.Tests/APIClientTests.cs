/*
 * Runs the TelmeVan client services against WCF hosts on 127.0.0.1. ApiServerFixture fills the
 * in-memory PremiSys context with two users and one site, starts a TelmeVanApiServer on three free
 * ports and points the singleton services at it. Tests then read the server's recorded Actions and
 * set the statuses it reports. The services are singletons whose addresses the fixtures and
 * RefusedSubscriptionTests rewrite, so all three classes share the "API server" collection and
 * never run at the same time. Status tests wait on an event set from the callback thread and
 * remove their handler in finally.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.ServiceModel;
using System.Text;
using System.Threading;
using TelmeVan.API.Enums;
using TelmeVan.APIClient.Status;
using TelmeVan.Utilities;
using Xunit;
using Api = TelmeVan.API.Objects;
using Premisys = TelmeVan.Premisys;
using StandIn = TelmeVanApiServer;

namespace TelmeVan.APIClient.Tests
{
    /// <summary>
    /// The API stand-in on three free ports of 127.0.0.1, its users and site in the in-memory
    /// PremiSys context, and the client services pointed at it through ServiceUrlHelper.
    /// </summary>
    public sealed class ApiServerFixture : IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so the memory context exists when
        /// the constructor inserts users and the site; Dispose releases it last.
        /// </summary>
        private readonly IDisposable _memoryContext = PremisysDataContextWrapper.UseMemoryContext();
        public readonly StandIn.TelmeVanApiServer Server;

        public ApiServerFixture()
        {
            var db = PremisysDataContextWrapper.DataContext;
            // Two password schemes for ValidateUser. "api" stores a PasswordUtility hash. "legacy"
            // stores the Base64 MD5 of the password followed by its salt "pepper", computed on the
            // next line.
            db.SysUsers.InsertOnSubmit(new Premisys.SysUser { User_ID = Guid.NewGuid(), Name = "api", Password = PasswordUtility.CreatePasswordHash("secret") });
            var oldHash = Convert.ToBase64String(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes("door42" + "pepper")));
            db.SysUsers.InsertOnSubmit(new Premisys.SysUser { User_ID = Guid.NewGuid(), Name = "legacy", Salt = "pepper", Password = oldHash });
            db.Sites.InsertOnSubmit(new Premisys.Site { SITE_ID = 1 });
            db.Nodes.InsertOnSubmit(new Premisys.Node { NameSpace_ID = NameSpaceIdEnum.Site, Node_ID = 1, Name = "Head office" });
            db.SubmitChanges();

            // One free port each for the query, action and status endpoints; ServiceUrlHelper
            // builds the matching URLs.
            int queryPort = StandIn.TelmeVanApiServer.FreePort(), actionPort = StandIn.TelmeVanApiServer.FreePort(), statusPort = StandIn.TelmeVanApiServer.FreePort();
            Server = new StandIn.TelmeVanApiServer(queryPort, actionPort, statusPort);
            var urls = new ServiceUrlHelper("127.0.0.1");
            QueryService.Instance.InitQueryAPIClient("QueryAPIEndpoint", urls.QueryApiUrl(queryPort));
            ActionService.Instance.InitActionAPIClient("ActionAPIEndpoint", urls.ActionApiUrl(actionPort));
            StatusService.Instance.HostAddress = urls.StatusApiUrl(statusPort);
        }

        /// <summary>
        /// The clients are aborted before the server is disposed, and the memory context goes last,
        /// once neither uses it.
        /// </summary>
        public void Dispose()
        {
            StatusService.Instance.Abort();
            QueryService.Instance.Abort();
            ActionService.Instance.Abort();
            Server.Dispose();
            _memoryContext.Dispose();
        }
    }

    /// <summary>
    /// Each class using IClassFixture gets its own ApiServerFixture and so its own server; the
    /// shared collection makes xUnit run these classes one after another.
    /// </summary>
    [Collection("API server")]
    public class APIClientTests : IClassFixture<ApiServerFixture>
    {
        private readonly StandIn.TelmeVanApiServer _server;

        public APIClientTests(ApiServerFixture fixture)
        {
            _server = fixture.Server;
        }

        internal static Api.Node Node(short namespaceId, short nodeId, string name)
        {
            return new Api.Node(new Premisys.Node { NameSpace_ID = namespaceId, Node_ID = nodeId, Name = name, Parent_NameSpace_ID = NameSpaceIdEnum.SCP, Parent_Node_ID = 4 });
        }

        [Fact]
        public void ValidateUserSendsTheSaltedMd5HashOrThePasswordTheServerAsksFor()
        {
            // "legacy" has an MD5 hash with salt "pepper"; "api" a newer hash, for which the salt is ":1:".
            Assert.Equal(UserValidationResult.Valid, QueryService.Instance.ValidateUser("legacy", "door42"));
            // One changed character gives InvalidPassword under both hash schemes.
            Assert.Equal(UserValidationResult.InvalidPassword, QueryService.Instance.ValidateUser("legacy", "door43"));
            Assert.Equal(UserValidationResult.Valid, QueryService.Instance.ValidateUser("api", "secret"));
            Assert.Equal(UserValidationResult.InvalidPassword, QueryService.Instance.ValidateUser("api", "Secret"));
        }

        [Fact]
        public void ReadObjectReadsTheSiteOfASiteNode()
        {
            // Only the namespace, id and name of the node are sent; the result must be an Api.Site
            // whose node reports object type Site.
            var site = QueryService.Instance.ReadObject("api", "secret", Node(NameSpaceIdEnum.Site, 1, "Head office"));

            var read = Assert.IsType<Api.Site>(site);
            Assert.Equal("Head office", read.Node.Name);
            Assert.Equal(AccessObjectType.Site, read.Node.ObjectType);
        }

        [Fact]
        public void AnActionTheValidatorRefusesIsNotSent()
        {
            int before = _server.Actions.Count;

            // The values after the node are floor, strike time, held-open time and pre-alarm time,
            // in the order the recorded string in AMomentaryUnlockOfADoorReachesTheServer shows. A
            // strike time of 256 is out of range, and a monitor-point node is refused as the
            // target.
            Assert.Throws<ArgumentOutOfRangeException>("strikeTime", () =>
                ActionService.Instance.MomentaryUnlock("api", "secret", Node(NameSpaceIdEnum.Door, 5, "Front door"), -1, 256, 0, 0));
            Assert.Throws<ArgumentException>(() =>
                ActionService.Instance.MomentaryUnlock("api", "secret", Node(NameSpaceIdEnum.MonitorPoint, 8, "Contact"), -1, 5, 0, 0));
            // The unchanged Actions count shows both refusals happened in the client, before any
            // call reached the server.
            Assert.Equal(before, _server.Actions.Count);
        }

        [Fact]
        public void TheValidatorKeepsEachActionsRangesUnderTheClientsCommandNames()
        {
            int before = _server.Actions.Count;

            // A single pulse may last 32767, a repeating one 255 per value; SoftAPB takes an occupancy; Empty is no LED mode.
            Assert.Throws<ArgumentOutOfRangeException>("pulseOnTime", () => ActionService.Instance.ControlPoint(
                "api", "secret", Node(NameSpaceIdEnum.ControlPoint, 7, "Relay"), ControlPointCommand.Pulse, 32768, 0, 0));
            Assert.Throws<ArgumentOutOfRangeException>("pulseOffTime", () => ActionService.Instance.ControlPoint(
                "api", "secret", Node(NameSpaceIdEnum.ControlPoint, 7, "Relay"), ControlPointCommand.RepeatingPulse, 255, 256, 1));
            Assert.Throws<ArgumentOutOfRangeException>("occupancy", () => ActionService.Instance.AccessAreaControl(
                "api", "secret", Node(NameSpaceIdEnum.AccessArea, 3, "Lobby"), AreaSetCommand.SoftAPB, -1));
            Assert.Throws<ArgumentException>(() => ActionService.Instance.ReaderLedMode(
                "api", "secret", Node(NameSpaceIdEnum.Elevator, 6, "Lift"), LedMode.Empty));
            // No refused call reaches the server. Each exception names the client's parameter,
            // such as pulseOnTime for the first value after the command.
            Assert.Equal(before, _server.Actions.Count);
        }

        [Fact]
        public void AMomentaryUnlockOfADoorReachesTheServer()
        {
            ActionService.Instance.MomentaryUnlock("api", "secret", Node(NameSpaceIdEnum.Door, 5, "Front door"), -1, 5, 30, 20, "desk");

            // The server records each action as one string naming the node and every argument,
            // including the device name "desk", so a changed argument order fails here.
            Assert.Contains("ExecuteAction_MomentaryUnlock 70/5 floor=-1 strike=5 heldOpen=30 preAlarm=20 device=desk", _server.Actions);
        }

        /// <summary>The door's status on the server: mode Card, reader active, strike active, door open, access word forced open, REX idle, flags 0x21, alternate reader offline.</summary>
        internal static void SetDoorStatus(StandIn.TelmeVanApiServer server, Api.Node door)
        {
            // Only the short and string attributes carry values; the int and boolean attributes
            // are empty arrays, not null.
            server.SetStatus(new StandIn.StatusEventArgs
            {
                MessageType = StatusMessageType.Door,
                Node = new[] { door },
                ShortStatusAttribs = new short[] { 5, 1, 1, 1, 0x0004, 0, 0, 0x21, 0x0008 },
                StringStatusAttribs = new[] { "LedMode2" },
                IntStatusAttribs = new int[0],
                BooleanStatusAttribs = new bool[0],
            });
        }

        [Fact]
        public void ASubscriptionReceivesTheRequestedDoorAndControllerStatusDecoded()
        {
            var door = Node(NameSpaceIdEnum.Door, 5, "Front door");
            SetDoorStatus(_server, door);
            // The controller's transaction buffer: size, oldest, last reported, last logged; its reporting disabled.
            var controller = Node(NameSpaceIdEnum.SCP, 4, "Panel");
            _server.SetStatus(new StandIn.StatusEventArgs
            {
                MessageType = StatusMessageType.ControllerTransaction,
                Node = new[] { controller },
                ShortStatusAttribs = new short[] { 1 },
                IntStatusAttribs = new[] { 1000, 3, 7, 9 },
                StringStatusAttribs = new string[0],
                BooleanStatusAttribs = new bool[0],
            });
            // Callbacks arrive on a WCF thread, so the list is locked and the test thread waits on
            // arrived.
            var received = new List<StatusBase>();
            var arrived = new ManualResetEventSlim();
            StatusCallbackEventHandler handler = e => { lock (received) received.Add(e.Status); arrived.Set(); };
            StatusService.Instance.StatusReceived += handler;
            try
            {
                StatusService.Instance.Subscribe("api", "secret");
                Assert.True(StatusService.Instance.RequestDoorStatus("api", "secret", door));
                Assert.True(arrived.Wait(TimeSpan.FromSeconds(20)));
                // Reset clears the door's signal, so the next wait succeeds only when the
                // controller status arrives.
                arrived.Reset();
                Assert.True(StatusService.Instance.RequestControllerStatus("api", "secret", controller));
                Assert.True(arrived.Wait(TimeSpan.FromSeconds(20)));
            }
            finally
            {
                StatusService.Instance.StatusReceived -= handler;
            }

            // The handler is removed before the checks, so exactly two statuses arrived, in
            // request order: the door first, then the controller's transaction status.
            Assert.Equal(2, received.Count);
            var status = Assert.IsType<DoorStatus>(received[0]);
            Assert.Equal((short)5, status.Id);
            Assert.Equal(NameSpaceIdEnum.Door, status.NamespaceId);
            Assert.Equal(ReaderModeType.Card, status.Mode);
            Assert.True(status.StrikeStatus.IsActive);
            Assert.True(status.PointStatus.IsActive);
            Assert.True(status.AccessStatus.IsForcedOpen);
            Assert.False(status.AccessStatus.IsUnlocked);
            Assert.Equal("LedMode2", status.LedMode);
            Assert.Equal((short)0x21, status.Flags.Value);
            Assert.True(status.AltReaderStatus.IsOffline);
            var transactions = Assert.IsType<ControllerTransactionStatus>(received[1]);
            Assert.Equal(NameSpaceIdEnum.SCP, transactions.NamespaceId);
            // TransactionBufferSize is the first int attribute, 1000; the single short 1 shows up
            // as IsTransactionReportingDisabled.
            Assert.Equal(1000, transactions.TransactionBufferSize);
            Assert.True(transactions.IsTransactionReportingDisabled);
        }
    }

    /// <summary>
    /// A server of its own: under Mono a client aborted with its duplex session open can leave the
    /// server's net.tcp listener waiting on a connection that never sends its preamble (seen now and
    /// then under load), so no later subscription to that server is accepted. The classes run one after another (same collection):
    /// the client services are singletons.
    /// </summary>
    [Collection("API server")]
    public class StatusSubscriberLeavesTests : IClassFixture<ApiServerFixture>
    {
        private readonly StandIn.TelmeVanApiServer _server;

        public StatusSubscriberLeavesTests(ApiServerFixture fixture)
        {
            _server = fixture.Server;
        }

        /// <summary>
        /// A subscriber that has left (its channel aborted) is dropped when the server's callback
        /// to it fails; the request still succeeds and the other subscription still receives it.
        /// </summary>
        [Fact]
        public void ASubscriptionStillReceivesTheRequestedStatusAfterAnotherOneLeft()
        {
            var door = APIClientTests.Node(NameSpaceIdEnum.Door, 6, "Back door");
            APIClientTests.SetDoorStatus(_server, door);
            var arrived = new ManualResetEventSlim();
            StatusCallbackEventHandler handler = e => arrived.Set();
            StatusService.Instance.StatusReceived += handler;
            // Aborted, not unsubscribed: Mono's WCF times out closing a duplex session (one minute).
            // Both subscribe before the other one leaves (see the class).
            var leaving = new StatusAPI.StatusAPIClient(new InstanceContext(new StatusCallback()), "StatusAPIEndpoint", new EndpointAddress(StatusService.Instance.HostAddress));
            try
            {
                // leaving is a separate client with its own callback instance and the configured
                // StatusAPIEndpoint, at the singleton's address. Abort drops its channel without
                // unsubscribing.
                leaving.Subscribe("api", "secret");
                StatusService.Instance.Subscribe("api", "secret");
                leaving.Abort();

                // arrived is set only by the singleton's handler, so this wait shows the remaining
                // subscriber was still served.
                Assert.True(StatusService.Instance.RequestDoorStatus("api", "secret", door));
                Assert.True(arrived.Wait(TimeSpan.FromSeconds(20)));
            }
            finally
            {
                // Abort runs again in case an assertion failed before the first call; aborting an
                // already aborted WCF client does nothing. The singleton is aborted too, so the
                // class leaves no session open.
                leaving.Abort();
                StatusService.Instance.StatusReceived -= handler;
                StatusService.Instance.Abort();
            }
        }
    }

    /// <summary>A server that refuses every subscription: Subscribe answers false.</summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single)]
    public class RefusingServer : TransactionAPI.ITransactionAPI, AlarmAckAPI.IAlarmAckAPI, StatusAPI.IStatusAPI
    {
        /// <summary>
        /// One Subscribe and one Unsubscribe answer for all three contracts. The event methods are
        /// explicit implementations that ignore their calls.
        /// </summary>
        public bool Subscribe(string authUserName, string password) { return false; }
        public bool Unsubscribe() { return false; }
        void TransactionAPI.ITransactionAPI.TransactionEvent(string authUserName, string password, long transactionId, short transactionTypeId, short sourceTypeId, short transactionCode, long cardNumber, DateTime transactionTime, DateTime gmtTime) { }
        void AlarmAckAPI.IAlarmAckAPI.AlarmAckEvent(string authUserName, string password, AlarmAckAPI.AlarmAckEventArgs e) { }
        void StatusAPI.IStatusAPI.StatusEvent(string authUserName, string password, StatusAPI.StatusEventArgs statusEvent1) { }
    }

    [Collection("API server")]
    public class RefusedSubscriptionTests
    {
        [Fact]
        public void ASubscriptionTheServerRefusesThrows()
        {
            var urls = new ServiceUrlHelper("127.0.0.1");
            var hosts = new List<ServiceHost>();
            var server = new RefusingServer();
            // Hosts the single RefusingServer instance for one contract on its own free port
            // without transport security. It records the host for cleanup and returns the URL
            // built for that port.
            Func<Type, Func<int, string>, string> host = (contract, url) =>
            {
                int port = StandIn.TelmeVanApiServer.FreePort();
                // WCF accepts a ServiceHost built around an instance only with
                // InstanceContextMode.Single, which RefusingServer declares.
                var serviceHost = new ServiceHost(server);
                serviceHost.AddServiceEndpoint(contract, new NetTcpBinding(SecurityMode.None), url(port));
                serviceHost.Open();
                hosts.Add(serviceHost);
                return url(port);
            };
            // Each service gets its own host. A later fixture's constructor sets StatusService's
            // address back to its own server.
            TransactionService.Instance.HostAddress = host(typeof(TransactionAPI.ITransactionAPI), urls.TransactionApiUrl);
            AlarmAckService.Instance.HostAddress = host(typeof(AlarmAckAPI.IAlarmAckAPI), urls.AlarmAckApiUrl);
            StatusService.Instance.HostAddress = host(typeof(StatusAPI.IStatusAPI), urls.StatusApiUrl);
            try
            {
                // A false Subscribe surfaces as InvalidOperationException in each service.
                // Afterwards AlarmAckService's channel is Closed and StatusService reports no
                // connection.
                Assert.Throws<InvalidOperationException>(() => TransactionService.Instance.Subscribe("api", "wrong"));
                Assert.Throws<InvalidOperationException>(() => AlarmAckService.Instance.Subscribe("api", "wrong"));
                Assert.Equal(CommunicationState.Closed, AlarmAckService.Instance.State);
                Assert.Throws<InvalidOperationException>(() => StatusService.Instance.Subscribe("api", "wrong"));
                Assert.False(StatusService.Instance.IsConneted());
            }
            finally
            {
                // The status client is aborted before the hosts, so no session stays open on the
                // singleton for the next class.
                StatusService.Instance.Abort();
                foreach (var serviceHost in hosts)
                    serviceHost.Abort();
            }
        }
    }
}
