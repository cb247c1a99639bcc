/*
 * Carries the optional filters for a card search: card ID, printed number, name, status,
 * department, card type, user type, personal ID and an expiry cutoff. Validate screens the two
 * name fields for disallowed characters. It blanks any field that fails and reports false, so a
 * caller can run it before using the criteria.
 */
using System;
using Solrovia.GMS_API.AccessControl;

namespace Solrovia.GMS_API.Data.CardSearch
{
  [Serializable]
  public class CardSearchCriteria
  {
    public CardSearchCriteria()
    {
    }

    private CardUniqueID m_cardId = null;
    public CardUniqueID CardID
    {
        get{ return m_cardId; }
        set{ m_cardId = value; }
    }
    
    /// <summary>
    /// The printed number starts at the largest ulong value, not 0.
    /// </summary>
    private ulong m_printedNo = UInt64.MaxValue;
    public ulong PrintedNo
    {
        get{ return m_printedNo; }
        set{ m_printedNo = value; }
    }

    
    /// <summary>
    /// The text filters start as empty strings, so Validate's Contains calls work on a freshly
    /// built object.
    /// </summary>
    private String m_firstName = String.Empty;

    public String FirstName
    {
        get { return m_firstName; }
        set { m_firstName = value; }
    }

    
    private String m_lastName = String.Empty;

    public String LastName
    {
        get { return m_lastName; }
        set { m_lastName = value; }
    }

    
    private String m_cardStatus = String.Empty;

    public String CardStatus
    {
        get { return m_cardStatus; }
        set { m_cardStatus = value; }
    }

    
    private String m_department = String.Empty;

    public String Department
    {
        get { return m_department; }
        set { m_department = value; }
    }

    
    private String m_cardType = String.Empty;

    public String CardType
    {
        get { return m_cardType; }
        set { m_cardType = value; }
    }

    
    private String m_userType = String.Empty;

    public String UserType
    {
        get { return m_userType; }
        set { m_userType = value; }
    }

    
    private String m_personalID = String.Empty;

    public String PersonalID
    {
        get { return m_personalID; }
        set { m_personalID = value; }
    }

    
    /// <summary>
    /// No expiry cutoff is set until a caller assigns one.
    /// </summary>
    private GmsDateTime m_expiresBefore = null;

    public GmsDateTime ExpiresBefore
    {
        get { return m_expiresBefore; }
        set { m_expiresBefore = value; }
    }

    // Searching fails if special chars are used in the search drop down menu.
    // Mitigation; clear entered values and return false if any chars are present
    // which could potentially be used to break the windows service.    
    public Boolean Validate()
    {
       // This stays true unless at least one name field gets cleared below.
       Boolean ok = true;

      // escape char list as per CSS 3340
      if (FirstName.Contains(";") ||
    	   FirstName.Contains("--") ||
      	FirstName.Contains("/") ||
      	FirstName.Contains("\\") ||
      	FirstName.Contains(".") ||
      	FirstName.Contains("*"))
		{
      	// Only the offending field is blanked; the other criteria are left as they were.
      	ok = false;
		   FirstName = "";
      }
		
		// Last name is checked separately, so one call can clear both names. "--" is matched only
		// as a pair, so "Smith-Jones" passes.
		if (LastName.Contains(";") ||
    	   LastName.Contains("--") ||
      	LastName.Contains("/") ||
      	LastName.Contains("\\") ||
      	LastName.Contains(".") ||
      	LastName.Contains("*"))
		{
      	ok = false;
      	LastName = "";
      }
       
      // Example: FirstName "A.B" and LastName "Smith" returns false, with FirstName now "" and
      // LastName kept.
      return ok;
    }
  }
}
