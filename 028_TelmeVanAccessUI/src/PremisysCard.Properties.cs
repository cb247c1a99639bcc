using System;

namespace TelmeVan.AccessUI
{
    using TelmeVan.AccessUI.Objects;
    using D = TelmeVan.Premisys;

    /// <summary>
    /// Converts Premisys cards to access UI cards
    /// </summary>
    public static class PremisysCard
    {
        /// <summary>
        /// An empty nullable field of the source card is read as Card.Read maps it (the default, or
        /// NOT_SET_SHORT for issue code, vacation days and use count), so a card with no
        /// activation, deactivation, flags, issue code, vacation or use count still converts.
        /// </summary>
        public static Card ToAccessUICard(this D.Card card)
        {
            // The new card gets id 0 and issue date set to the moment of conversion, not a stored
            // value.
            Card newCard = new Card(0, null, card.CardHolder_ID,card.Card_Number)
            {
                ActivationDate = card.Activation_Time.GetValueOrDefault(),
                DeactivationDate = card.Deactivation_Time.GetValueOrDefault(),
                Flags = card.Flags.GetValueOrDefault(),
                IssueDate = DateTime.Now,
                IssueCode = card.Issue_Code ?? IDConstants.NOT_SET_SHORT,
                PIN = card.PinNumber,
                VacationStartDate = card.Vacation_Date.GetValueOrDefault(),
                VacationDays = card.Vacation_Days ?? IDConstants.NOT_SET_SHORT,
                UseCount = card.Use_Count ?? IDConstants.NOT_SET_SHORT
            };
            return newCard;
        }
    }
}
