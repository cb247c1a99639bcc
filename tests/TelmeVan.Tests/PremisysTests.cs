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
                db.Channels.InsertOnSubmit(new Channel { Channel_ID = 3, SITE_ID = 9 });
                db.SCPs.InsertOnSubmit(new SCP { SCP_ID = 4, Channel_ID = 2 });
                db.AccessControlReaders.InsertOnSubmit(new AccessControlReader { ACR_ID = 5, SCP_ID = 4 });
                // Nothing is seen before SubmitChanges.
                Assert.Null(Site.Read(1));
                db.SubmitChanges();

                Assert.Equal(1, Site.Read(1).SITE_ID);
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
    }
}
