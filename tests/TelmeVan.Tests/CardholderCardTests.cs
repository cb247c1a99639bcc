/*
 * Checks card deletion against an in-memory cardholder context. Each test inserts and submits card
 * rows first, then deletes by card number or through an instance, and reads back what remains.
 */
using System.Linq;
using TelmeVan.Cardholders;
using Xunit;

namespace TelmeVan.Tests
{
    public class CardholderCardTests
    {
        [Fact]
        public void DeletingACardRemovesItsRowAndLeavesTheOthers()
        {
            // Inside this block DataContext is the memory context that the test fills and then
            // queries.
            using (CardholdersDataContextWrapper.UseMemoryContext())
            {
                var db = CardholdersDataContextWrapper.DataContext;
                db.Cardholder_Cards.InsertOnSubmit(new Cardholder_Card { Card_Number = 1001, CardHolder_ID = 7 });
                db.Cardholder_Cards.InsertOnSubmit(new Cardholder_Card { Card_Number = 1002, CardHolder_ID = 7 });
                db.SubmitChanges();

                Cardholder_Card.Delete(1001);
                // Deleting a number that has no row is expected to pass without an exception,
                // since no Assert.Throws wraps this call.
                Cardholder_Card.Delete(5555);

                Assert.Null(Cardholder_Card.Read(1001));
                Assert.Equal(7, Cardholder_Card.Read(1002).CardHolder_ID);
            }
        }

        [Fact]
        public void DeletingAHoldersCardKeepsTheSameNumberOfAnotherHolder()
        {
            using (CardholdersDataContextWrapper.UseMemoryContext())
            {
                var db = CardholdersDataContextWrapper.DataContext;
                db.Cardholder_Cards.InsertOnSubmit(new Cardholder_Card { Card_Number = 1001, CardHolder_ID = 7 });
                db.Cardholder_Cards.InsertOnSubmit(new Cardholder_Card { Card_Number = 1001, CardHolder_ID = 8 });
                db.SubmitChanges();

                // Only holder 8's row may go. The expected result keeps holder 7's row with the
                // same card number 1001, so the instance delete has to match on both fields.
                new Cardholder_Card { Card_Number = 1001, CardHolder_ID = 8 }.Delete();

                Assert.Equal(new long[] { 7 }, db.Cardholder_Cards.Where(c => c.Card_Number == 1001).Select(c => c.CardHolder_ID));
            }
        }
    }
}
