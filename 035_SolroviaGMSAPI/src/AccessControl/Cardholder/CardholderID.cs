/*
 * Holds the card ID that identifies a cardholder and creates an empty one on first read if none
 * was set.
 */
using System;
using Solrovia.GMS_API.AccessControl;

namespace Solrovia.GMS_API.AccessControl.Cardholder
{
    [Serializable]
    public sealed class CardholderID
    {
        private CardUniqueID m_id = null;
        // Constructors
        public CardholderID()
        {
        }

        public CardholderID(CardUniqueID id)
        {
            // Builds a new CardUniqueID from id instead of keeping the caller's instance.
            m_id = new CardUniqueID(id);
        }

        public CardUniqueID CardID
        {
            get
            {
                // The getter never returns null; a null stored through the setter is replaced on
                // the next read.
                if (m_id == null)
                    m_id = new CardUniqueID();
                return m_id;
            }
            set { m_id = value; }
        }

    }
}
