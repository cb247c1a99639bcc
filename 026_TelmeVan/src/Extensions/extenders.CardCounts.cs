/*
 * Counts the cards of one cardholder and the total number of cardholders; each call opens and
 * disposes its own data context using a connection string from application settings.
 */
using System;
using System.Linq;
using TelmeVan.Premisys;
using TelmeVan.Cardholders;

namespace TelmeVan.Extensions
{
    public static class extenders
    {
        public static Int32 CardCount(this Cardholder c)
        {
            Int32 count = 0;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Matches on CardHolder_ID, so a cardholder with no cards gives 0.
                count = db.Cards.Count(card => card.CardHolder_ID == c.CardHolder_ID);
            }

            return count;
        }

        public static Int32 CardholderCount()
        {
            Int32 count = 0;

            using (CardholdersDataContext db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                count = db.Cardholders.Count();
            }

            return count;
        }
    }
}
