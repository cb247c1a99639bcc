using System;
using System.Linq;
using System.Threading;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.BunchCommands;
using Xunit;

namespace TelmeVan.Access.Tests
{
    /// <summary>Commands from the program's builders and clients, sent to the access system manager stand-in.</summary>
    [Collection("AccessServices")]
    public class CommandTests : IDisposable
    {
        private readonly AccessServicesFixture _services;
        private readonly IDisposable _memoryDatabase;
        private readonly AccessSystemManagerClient _asm;

        public CommandTests(AccessServicesFixture services)
        {
            _services = services;
            _services.Host.AccessSystem.Reply = null;
            _memoryDatabase = PremisysDataContextWrapper.UseMemoryContext();
            _asm = new AccessSystemManagerClient(services.Url("AccessSystemServices"));
            _asm.Connect(true);
        }

        public void Dispose()
        {
            _asm.Disconnect(false);
            _memoryDatabase.Dispose();
        }

        private static TimeZoneInfo CentralEuropeanZone()
        {
            var rule = TimeZoneInfo.AdjustmentRule.CreateAdjustmentRule(new DateTime(2000, 1, 1), new DateTime(2099, 12, 31), TimeSpan.FromHours(1),
                TimeZoneInfo.TransitionTime.CreateFloatingDateRule(new DateTime(1, 1, 1, 2, 0, 0), 3, 5, DayOfWeek.Sunday),
                TimeZoneInfo.TransitionTime.CreateFloatingDateRule(new DateTime(1, 1, 1, 3, 0, 0), 10, 5, DayOfWeek.Sunday));
            return TimeZoneInfo.CreateCustomTimeZone("Test CET", TimeSpan.FromHours(1), "Test CET", "Test CET", "Test CEST", new[] { rule });
        }

        /// <summary>
        /// The daylight saving download of a controller: one 1116 command a year from the starting
        /// year, never past 2029, each for its year, all answered by the panel.
        /// </summary>
        [Fact]
        public void DaylightSavingDownloadReachesTheControllerAsOneCommandPerYearUpTo2029()
        {
            var before = _services.Host.AccessSystem.Commands.Count;
            var manager = new MercuryCmdManager(_asm);

            AccessSystemInterface.DaylightSavingsTimeConfig(7, manager.Add, CentralEuropeanZone(), 2027, 4, "PANELHOST");
            manager.SendCommandsGetResults(10000);

            var received = _services.Host.AccessSystem.Commands.Skip(before).ToList();
            Assert.Equal(3, received.Count);
            Assert.All(received, c =>
            {
                Assert.Equal(MercuryCfgCmnd.MercuryCmdScpDaylight, c.CommandType);
                Assert.Equal(7, c.PanelNumber);
                Assert.Equal("PANELHOST", c.Computer);
            });
            // The change dates come from the zone's rules, which Mono's TimeZoneInfo does not keep
            // for a made zone (it reports a fixed 1 January rule), so only the years are checked.
            Assert.Equal(new short[] { 2027, 2028, 2029 }, received.Select(c => ((MERC_CMD_SCP_DAYLIGHT)c.Command).StartYear).ToArray());
            Assert.All(received, c => Assert.Equal(7, ((MERC_CMD_SCP_DAYLIGHT)c.Command).SCP_Number));
            Assert.Equal(3, manager.CmdSuccesses.Count());
            Assert.False(manager.HasPending);
        }

        /// <summary>
        /// The daylight saving times of a year are its summer's, as the zone gives them, also
        /// where the runtime (Mono) splits the year into a winter and a summer rule.
        /// </summary>
        [Fact]
        public void DaylightSavingTimesOfAYearAreItsSummerTransitions()
        {
            var daylight = DateTimeHelper.GetDaylightSavingsTimes(2027, TimeZoneInfo.FindSystemTimeZoneById("America/Chicago"));

            Assert.Equal(new DateTime(2027, 3, 14, 2, 0, 0), daylight.Start);
            // Mono gives the end as the last second of daylight time, Windows as its end
            Assert.Equal(new DateTime(2027, 11, 7, 2, 0, 0), daylight.End, TimeSpan.FromSeconds(1));
            Assert.Equal(TimeSpan.FromHours(1), daylight.Delta);
        }

        /// <summary>A command the panel refuses ends in the failures with the NAK reason the panel gave.</summary>
        [Fact]
        public void RefusedCommandEndsInTheFailuresWithThePanelsReason()
        {
            _services.Host.AccessSystem.Reply = (command, sequence) =>
                new SCPReplyCmndStatus(false, sequence, string.Empty, new SCPReplyNAK(NAKReasons.InvalidCmdType1));
            var manager = new MercuryCmdManager(_asm);

            AccessSystemInterface.DaylightSavingsTimeConfig(3, manager.Add, CentralEuropeanZone(), 2028, 1, "PANELHOST");
            manager.SendCommandsGetResults(10000);

            var failed = Assert.Single(manager.CmdFailures);
            Assert.False(manager.HasSuccesses);
            Assert.Equal(NAKReasons.InvalidCmdType1, failed.CmdStatus.NAK.Reason);
            Assert.False(failed.CommandSuccess);
        }

        /// <summary>
        /// Transaction polling control: reporting on is index -2 (resume from the last reported
        /// transaction), off is -1, sent to the panel as a transaction index command.
        /// </summary>
        [Fact]
        public void TransactionPollingControlReachesThePanelAsATransactionIndexCommand()
        {
            var before = _services.Host.AccessSystem.Commands.Count;

            _asm.TransactionPollingControl(12, "PANELHOST", true);
            _asm.TransactionPollingControl(12, "PANELHOST", false);

            var received = _services.Host.AccessSystem.Commands.Skip(before).ToList();
            Assert.Equal(2, received.Count);
            Assert.All(received, c => Assert.Equal(MercuryCfgCmnd.MercuryCmdTranIndex, c.CommandType));
            Assert.Equal(new[] { -2, -1 }, received.Select(c => ((MERC_CMD_TRANINDEX)c.Command).TransactionIndex).ToArray());
            Assert.All(received, c => Assert.Equal(12, ((MERC_CMD_TRANINDEX)c.Command).SCPNumber));
        }

        /// <summary>
        /// A card download asked for by a client reaches the manager with the client's session, and
        /// the progress the manager reports comes back to that session's event client.
        /// </summary>
        [Fact]
        public void CardDownloadReachesTheManagerAndItsProgressComesBackToTheSession()
        {
            var session = Guid.NewGuid();
            var received = new ManualResetEventSlim();
            BunchCommandsEvent progress = null;
            var events = new BunchCommandsEventClient(_services.Url("AccessEventServices"));
            events.Connect(true);
            events.BunchCommandsEventReceived += (sender, args) => { progress = args.Event; received.Set(); };
            events.SubscribeToBunchCommandsEvents();
            _services.Host.AccessSystem.CardDownloadFinishedStatus = 2;

            _asm.DownloadCards(21, session);

            Assert.Contains(Tuple.Create(21, session), _services.Host.AccessSystem.CardDownloads);
            Assert.True(received.Wait(10000));
            Assert.Equal(session, progress.ClientSessionId);
            Assert.Equal(2, progress.DownloadStatus);
            events.UnsubscribeToBunchCommandsEvents();
            events.Disconnect(false);
        }
    }
}
