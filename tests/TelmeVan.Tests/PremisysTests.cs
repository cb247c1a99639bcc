/*
 * Exercises Premisys business methods against the in-memory data context. Each test fills rows
 * through InsertOnSubmit and SubmitChanges, then reads them back through static Read, Enumerate
 * and Set methods. The tests cover lookups by id, card links to access groups, next-card-number
 * rules, IO board address assignment and elevator relay time zones.
 */
using System.Linq;
using TelmeVan;
using TelmeVan.Premisys;
using Xunit;

namespace TelmeVan.Tests
{
    public class PremisysTests
    {
        [Fact]
        public void BusinessMethodsReadSiteControllerAndDoorFromTheMemoryContext()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            {
                var db = PremisysDataContextWrapper.DataContext;
                db.Sites.InsertOnSubmit(new Site { SITE_ID = 1 });
                db.Channels.InsertOnSubmit(new Channel { Channel_ID = 2, SITE_ID = 1 });
                // Channel 3 belongs to site 9, which has no Site row. EnumerateChannels(1) below
                // must therefore filter by SITE_ID and return only channel 2.
                db.Channels.InsertOnSubmit(new Channel { Channel_ID = 3, SITE_ID = 9 });
                db.SCPs.InsertOnSubmit(new SCP { SCP_ID = 4, Channel_ID = 2 });
                db.AccessControlReaders.InsertOnSubmit(new AccessControlReader { ACR_ID = 5, SCP_ID = 4 });
                // Nothing is seen before SubmitChanges.
                Assert.Null(Site.Read(1));
                db.SubmitChanges();

                Assert.Equal(1, Site.Read(1).SITE_ID);
                // An id with no row gives null rather than an exception.
                Assert.Null(Site.Read(7));
                Assert.Equal(new short[] { 2 }, Site.EnumerateChannels(1).Select(c => c.Channel_ID));
                Assert.Empty(Site.EnumerateChannels(7));
                Assert.Equal(2, SCP.Read((short)4).Channel_ID);
                Assert.Equal((short)4, AccessControlReader.Read(5).SCP_ID);
            }
        }

        [Fact]
        public void AssigningCardsToAnAccessGroupLinksEachCardOnce()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            {
                var db = PremisysDataContextWrapper.DataContext;
                db.AccessGroups.InsertOnSubmit(new AccessGroup { AccessGroup_ID = 3, SITE_ID = -1 });
                db.SubmitChanges();
                var cards = new[] { new Card { Card_Number = 1001 }, new Card { Card_Number = 1002 } };

                var group = AccessGroup.Read(3);
                // AssignCards is called twice with the same two cards. The expected result of
                // exactly 1001 and 1002 means the second call adds no duplicate links.
                group.AssignCards(cards);
                group.AssignCards(cards);

                Assert.Equal(new long[] { 1001, 1002 },
                    db.CardAccessGroups.Where(l => l.AccessGroup_ID == 3).Select(l => l.Card_Number).OrderBy(n => n));
                Assert.Null(AccessGroup.Read(4));
            }

            // The database context tells links apart by card and group, so one card's links to
            // two groups stay two when read (the connection is never opened).
            using (var sql = new PremisysDataContext("Server=.;Database=Premisys"))
            {
                sql.CardAccessGroups.Attach(new CardAccessGroup { Card_Number = 1001, AccessGroup_ID = 3 });
                sql.CardAccessGroups.Attach(new CardAccessGroup { Card_Number = 1001, AccessGroup_ID = 4 });
            }
        }

        [Fact]
        public void SavingACardNumberMovesTheNextNumberOnlyForASequence()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            {
                // Increment stores the saved number plus one, so 500 gives 501, and Decrement
                // gives 499. Random leaves the stored 499 unchanged even though 900 is passed.
                Card.SetNextCardNumber(500, TelmeVan.Utilities.CardGenerationMethod.Increment);
                Assert.Equal(501, TelmeVan.Utilities.CardEntrySettings.Read().NextCardNumber);
                Card.SetNextCardNumber(500, TelmeVan.Utilities.CardGenerationMethod.Decrement);
                Assert.Equal(499, TelmeVan.Utilities.CardEntrySettings.Read().NextCardNumber);
                Card.SetNextCardNumber(900, TelmeVan.Utilities.CardGenerationMethod.Random);
                Assert.Equal(499, TelmeVan.Utilities.CardEntrySettings.Read().NextCardNumber);

                var db = PremisysDataContextWrapper.DataContext;
                db.Cards.InsertOnSubmit(new Card { Card_Number = 500, EncodedData = "AB12" });
                db.SubmitChanges();
                // The false results for 500 and AB12 come from the Card row just submitted. Number
                // 501 has no row, so it counts as unique.
                Assert.False(TelmeVan.Cardholders.Cardholder.IsCardNumberUnique(500));
                Assert.True(TelmeVan.Cardholders.Cardholder.IsCardNumberUnique(501));
                Assert.False(TelmeVan.Cardholders.Cardholder.IsCardEncodedDataUnique("AB12"));
            }
        }

        [Fact]
        public void AnIoBoardGetsAnAddressOnlyWhileNoOtherBoardHoldsIt()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            {
                var address = System.Net.IPAddress.Parse("10.0.0.7");
                // Assigning a free address returns that address; a refusal comes back as null
                // rather than as an exception.
                Assert.Equal(address, SIOIpAssignment.ID_SioAssignIp(1, address));
                // The same board may take its own address again; another board may not.
                Assert.Equal(address, SIOIpAssignment.ID_SioAssignIp(1, address));
                Assert.Null(SIOIpAssignment.ID_SioAssignIp(2, address));
                // Only one assignment row holds an address after the refused call, so board 2's
                // refusal stored no address.
                Assert.Single(PremisysDataContextWrapper.DataContext.SIOIpAssignments.Where(a => a.IpAddress.HasValue));
            }
        }

        [Fact]
        public void AnElevatorRelaysTimeZonesAreStoredAndChangedPerRelay()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            {
                // The last two arguments land in TimeZone_ID and OverRideTimeZone_ID, as checked
                // below. The third call rewrites relay 0, so its override becomes 12 while relay 1
                // keeps 21.
                ElevAccessLevelTimeZone.SetTimeZone(3, 0, 10, 11);
                ElevAccessLevelTimeZone.SetTimeZone(3, 1, 20, 21);
                ElevAccessLevelTimeZone.SetTimeZone(3, 0, 10, 12);

                var relay0 = ElevAccessLevelTimeZone.Read(3, 0);
                Assert.Equal((short?)10, relay0.TimeZone_ID);
                Assert.Equal(12, relay0.OverRideTimeZone_ID);
                Assert.Equal(21, ElevAccessLevelTimeZone.Read(3, 1).OverRideTimeZone_ID);
                // Relay 2 was never set, so Read gives null.
                Assert.Null(ElevAccessLevelTimeZone.Read(3, 2));
            }
        }
    }
}
