using System.Collections.Generic;
using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The cards of one card holder, as the card dialogs list them.
    /// </summary>
    public class CardCollection : System.Collections.CollectionBase
    {
        private readonly long _cardholderId;

        public CardCollection(long cardholderId)
        {
            _cardholderId = cardholderId;
        }

        public Objects.Card this[int index]
        {
            get { return (Objects.Card)List[index]; }
        }

        /// <summary>
        /// Reads the card holder's cards from the database, each with its own full read. The card
        /// table keeps no deleted cards, so showDeleted changes nothing; isGetStatusRequired
        /// leaves the cards as the database holds them, no status being asked of the panels here.
        /// </summary>
        public void Read(bool showDeleted = false, bool isGetStatusRequired = true)
        {
            List<long> cardNumbers;
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                cardNumbers = context.Cards.Where(card => card.CardHolder_ID == _cardholderId)
                    .Select(card => card.Card_Number).Distinct().OrderBy(number => number).ToList();
            }
            Clear();
            foreach (var cardNumber in cardNumbers)
            {
                var card = new Objects.Card(int.MinValue, null, _cardholderId, cardNumber);
                card.Read();
                List.Add(card);
            }
        }
    }
}
