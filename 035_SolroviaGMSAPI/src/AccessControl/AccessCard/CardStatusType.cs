/*
 * Represents a card status as a named ID of the card-status kind. The reserved values run from 0
 * to 7. Each value has a predicate that compares the inherited ID against it. The constructors
 * pass the enum's integer value to the base, optionally with a display name.
 */
using System;

namespace Solrovia.GMS_API.AccessControl.AccessCard
{
    [Serializable]
    public class CardStatusType : NamedID
    {
        public enum tReservedStatusIDs
        {
            eValidCard = 0x00,
            eBlockedCard = 0x01,
            eExpiredCard = 0x02,
            eTracedCard = 0x03,
            eInactiveCard = 0x04,
            eStolenCard = 0x05,
            eLostCard = 0x06,
            eReplacedCard = 0x07,
            /// <summary>
            /// This alias has the same value, 0, as eValidCard, so a status built from either name
            /// makes isValid return true.
            /// </summary>
            rstValid = eValidCard     // the name AccessCards uses
        }
    
        // Constructors
        public CardStatusType(tReservedStatusIDs id) : base(NamedIDType.eCardStatus, (int)id) { }
        public CardStatusType(tReservedStatusIDs id, string name) : base(NamedIDType.eCardStatus, (int)id, name) { }

        /// <summary>
        /// Each predicate tests for exactly one reserved value, so an ID outside 0 to 7 makes all
        /// eight return false.
        /// </summary>
        public bool isValid() { return ID == (int)CardStatusType.tReservedStatusIDs.eValidCard; }

        public bool isBlocked() { return ID == (int)CardStatusType.tReservedStatusIDs.eBlockedCard; }
        
        public bool isExpired() { return ID == (int)CardStatusType.tReservedStatusIDs.eExpiredCard; }

        public bool isTraced() { return ID == (int)CardStatusType.tReservedStatusIDs.eTracedCard; }

        public bool  isInactive() { return ID == (int)CardStatusType.tReservedStatusIDs.eInactiveCard; }

        public bool  isStolen() { return ID == (int)CardStatusType.tReservedStatusIDs.eStolenCard; }

        public bool  isLost() { return ID == (int)CardStatusType.tReservedStatusIDs.eLostCard; }

        public bool  isReplaced() { return ID == (int)CardStatusType.tReservedStatusIDs.eReplacedCard; }
    }
}
