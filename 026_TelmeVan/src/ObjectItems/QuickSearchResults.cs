namespace TelmeVan.ObjectItems
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using TelmeVan.Properties;

    /// <summary>
    ///     Wrapper around Cardholder Search Results, used for properly rendering results by Quick Search
    /// </summary>
    public class CardholderQuickSearchResult : QuickSearchResultBase
    {
        private string _firstName;
        private string _lastName;

        /// <summary>
        /// Creates a cardholder quick search result with multiple cards
        /// </summary>
        /// <param name="cardholderId">identifies the cardholder</param>
        /// <param name="firstName">cardholder's first name</param>
        /// <param name="lastName">cardholder's last name</param>
        /// <param name="cards">the cards</param>
        public CardholderQuickSearchResult(long cardholderId, string firstName, string lastName, List<CardAttributes> cards)
        {
            Cards = cards;
            CardholderId = cardholderId;
            this._firstName = firstName;
            this._lastName = lastName;

            TypeName = Resources.Cardholder;
            
            // Cards is rebuilt from an empty list so that every card goes through AddCard and its
            // CardNumber > 0 filter.
            this.Cards = new List<CardAttributes>();

            if (cards != null)
            {
                // A null list leaves Cards empty, and the name then holds only the cardholder's
                // name.
                cards.ForEach(this.AddCard);
            }

            // This is still needed when no card was added, because AddCard is the only other
            // caller and it never runs for a null list.
            SetNameProperty();
        }

        /// <summary>
        /// Adds a new card to the cardholder resut
        /// </summary>
        /// <param name="card">the card to add</param>
        public void AddCard(CardAttributes card)
        {
            // Cards with a number of zero or less are dropped, but the name is still refreshed
            // below.
            if (card.CardNumber > 0)
            {
                // Cards is an IReadOnlyList, so each add builds a new list and swaps it in rather
                // than changing the current one.
                List<CardAttributes> cardList = this.Cards.ToList();
                cardList.Add(card);
                this.Cards = cardList;
            }

            SetNameProperty();
        }

        private void SetNameProperty()
        {
            string nameFirstLast;

            // When either name part is blank, the parts are joined without a comma. For example,
            // last "Smith" with a blank first name gives "Smith".
            if (string.IsNullOrWhiteSpace(this._firstName) || string.IsNullOrWhiteSpace(this._lastName))
            {
                nameFirstLast = this._lastName + this._firstName;
            }
            else
            {
                nameFirstLast = this._lastName + ", " + this._firstName;
            }

            var cardsDescription = string.Empty;

            if (this.Cards != null && this.Cards.Any())
            {
                // Each card is rendered by CardAttributes.ToString. For example, "Smith, Ann
                // (1234[AP], 5678)".
                cardsDescription = " (" + string.Join(", ", this.Cards) + ")";
            }

            // Trim drops the trailing space added when there are no cards, and any outer space
            // from blank name parts.
            this.Name = (nameFirstLast + " " + cardsDescription).Trim();
        }

        /// <summary>
        /// Creates a cardholder quick search result
        /// </summary>
        /// <param name="cardholderId">identifies the cardholder</param>
        /// <param name="firstName">cardholder's first name</param>
        /// <param name="lastName">cardholder's last name</param>
        /// <param name="card">the cards</param>
        public CardholderQuickSearchResult(long cardholderId, string firstName, string lastName, CardAttributes card) : 
            this(cardholderId, firstName, lastName, new List<CardAttributes> { card})
        {
            
        }

        #region Nested type: CardAttributes

        /// <summary>
        /// Holds the properties of on cardholder card
        /// </summary>
        public struct CardAttributes
        {
            public long CardNumber { get; }

            public bool IsActive { get; }

            public bool IsPrimary { get; }

            public CardAttributes(long cardNumber, bool isActive, bool isPrimary)
            {
                this.CardNumber = cardNumber;
                this.IsActive = isActive;
                this.IsPrimary = isPrimary;
            }

            /// <summary>
            /// Returns a string that represents the current Card.
            /// </summary>
            /// <returns>
            /// A string that represents the current Card.
            /// </returns>
            public override string ToString()
            {
                // "A" marks an active card and "P" a primary one. Card 1234 that is both gives
                // "1234[AP]", and one that is neither gives plain "1234".
                var cardFlags = (this.IsActive ? "A" : string.Empty) + (this.IsPrimary ? "P" : string.Empty);

                if (!string.IsNullOrEmpty(cardFlags))
                {
                    cardFlags = "[" + cardFlags + "]";
                }

                var retval = string.Format("{0}{1}", this.CardNumber, cardFlags);

                return retval;
            }
        }
        #endregion
        public IReadOnlyList<CardAttributes> Cards { get; private set; }

        /// <summary>
        /// Cardholder ID for the result
        /// </summary>
        public readonly long CardholderId;
    }

    /// <summary>
    /// Builds the display name and type for a hardware result from its node and namespace ids.
    /// </summary>
    public class HardwareQuickSearchResult : QuickSearchResultBase
    {
        public HardwareQuickSearchResult(string name, short nodeId, short namespaceId, string typeName)
        {
            this.Name = name;
            this.NodeId = nodeId;
            this.NamespaceId = namespaceId;
            this.TypeName = typeName;
            
            
            // if it's a group, append Group.
            switch (namespaceId)
            {
                case 102:
                case 109:
                case 111:
                case 113:
                case 125:
                case 107:
                    TypeName += " Group";
                    break;
            }

            switch (namespaceId)
            {
                // Namespace ids 167, 178 and 180 get the "(ENGAGE) " prefix in front of the type
                // name.
                case 167:
                case 178:
                case 180:
                    TypeName = "(ENGAGE) " + TypeName;
                    break;
            }
        }

        public readonly short NodeId;
        public readonly short NamespaceId;
    }
    
    /// <summary>
    ///     Abstract class from which quick search results inherit; has common props used in session state
    /// </summary>
    public abstract class QuickSearchResultBase
    {  
        public string Name { get; protected set; }

        public string TypeName { get; protected set; }

        /// <summary>
        /// Determines whether the value contains each of the terms. Name must be set.
        /// </summary>
        /// <param name="searchTerms">The search terms.</param>
        /// <returns></returns>
        public bool ContainsAllTerms(string[] searchTerms)
        {
            // The match ignores case by upper-casing both sides. An empty term array returns true,
            // and a null Name or null term throws NullReferenceException.
            var terms = searchTerms.ToList();

            foreach (var term in terms)
            {
                if (!this.Name.ToUpper().Contains(term.ToUpper()))
                {
                    return false;
                }
            }

            return true;
        }
    }

    public static class QuickSearchTermHelper
    {
        /// <summary>
        /// Escapes the pattern characters of a SQL LIKE search so each one matches itself. For
        /// example, "50%_a[1]" becomes "50[%][_]a[[][]]1".
        /// </summary>
        public static string EscapeQuickSearchTerm(string searchTerm)
        {
            // Null, empty or whitespace-only input gives an empty string, not an escaped copy of
            // the whitespace.
            if (string.IsNullOrWhiteSpace(searchTerm))
            {
                return string.Empty;
            }
            var charArray = searchTerm.ToCharArray();
            var builder = new System.Text.StringBuilder();
            for (var i = 0; i < charArray.Length; i++)
            {
                // Wrapping a character in brackets makes LIKE treat it literally, and '[' and ']'
                // need this too because they open and close character sets.
                if (charArray[i] == '%' || charArray[i] == '_' || charArray[i] == '[' || charArray[i] == ']')
                {
                    builder.Append(string.Format("[{0}]", charArray[i]));
                }
                else
                {
                    builder.Append(charArray[i]);
                }
            }
            return builder.ToString();
        }
    }
}
