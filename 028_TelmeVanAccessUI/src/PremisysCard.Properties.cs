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
        /// Every nullable field of the source card is read with .Value, so a card with no
        /// activation, deactivation, flags, issue code, vacation or use count throws instead of
        /// converting.
        /// </summary>
        public static Card ToAccessUICard(this D.Card card)
        {
            // The new card gets id 0 and issue date set to the moment of conversion, not a stored
            // value.
            Card newCard = new Card(0, null, card.CardHolder_ID,card.Card_Number)
            {
                ActivationDate = card.Activation_Time.Value,
                DeactivationDate = card.Deactivation_Time.Value,
                Flags = card.Flags.Value,
                IssueDate = DateTime.Now,
                IssueCode = card.Issue_Code.Value,
                PIN = card.PinNumber,
                VacationStartDate = card.Vacation_Date.Value,
                VacationDays = card.Vacation_Days.Value,
                UseCount = card.Use_Count.Value
            };
            return newCard;
        }
    }
}
