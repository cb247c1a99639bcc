/*
 * Holds one read-only row of card search results. ToStrings flattens it into text columns for
 * display, and ValidTil is the only field a caller can change after construction.
 */
using System;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.AccessControl.AccessCard;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.AccessControl.Periodic;

namespace Solrovia.GMS_API.Data.CardSearch
{
  [Serializable]
  public class CardSearchResultEntry
  {
    /// <summary>
    /// The parameter order puts lastName before firstName, the reverse of the field order below.
    /// </summary>
    public CardSearchResultEntry(CardUniqueID id, String lastName, String firstName, String status, byte type, String dept, String expiryDate)
    {
      m_cardId = id;
      m_firstName = firstName;
      m_lastName = lastName;
      m_cardStatus = status;
      // The card type is stored as a byte here, while the search criteria keep it as text.
      m_cardType = type;                
      m_department = dept;
      m_validTil = expiryDate;
    }

    private CardUniqueID m_cardId = null;

    public CardUniqueID CardID
    {
      get { return m_cardId; }
    }

    private String m_firstName = String.Empty;

    public String FirstName
    {
      get { return m_firstName; }
    }

    private String m_lastName = String.Empty;

    public String LastName
    {
      get { return m_lastName; }
    }

    private String m_cardStatus = String.Empty;

    public String CardStatus
    {
      get { return m_cardStatus; }
    }



    private byte m_cardType  = 0;

    public byte CardType
    {
      get { return m_cardType; }
    }

    private String m_department = String.Empty;

    public String Department
    {
      get { return m_department; }
    }

    private String m_validTil = String.Empty;

    public String ValidTil
    {
        get { return m_validTil; }
        set { m_validTil = value; }
    }


    public String[] ToStrings()
    {
      // An entry without a card ID yields no row at all, rather than an array with an empty first
      // column.
      if (m_cardId == null)
        return null;

      // The columns are ID, last name, first name, status, department and valid-till, in that
      // order; CardType is not included.
      String[] newVals = new String[6];
      newVals[0] = m_cardId.ToString();
      newVals[1] = m_lastName;
      newVals[2] = m_firstName;
      newVals[3] = m_cardStatus;
      newVals[4] = m_department;
      newVals[5] = m_validTil;
      return newVals;
    }
  }
}
