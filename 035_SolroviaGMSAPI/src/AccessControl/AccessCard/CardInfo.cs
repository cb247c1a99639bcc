using System;

namespace Solrovia.GMS_API.AccessControl.AccessCard
{
	/// <summary>
	/// Serializable class to represent information about Access card.
	/// </summary>
	[Serializable]
	public class CardInfo : ICloneable
	{
		/// <summary>
		/// Default constructor:
		/// Creates CardInfo with the default card unique ID.
		/// </summary>
		public CardInfo()
		{
			// The default card ID holds the maximum card code, issue and facility, not zeros.
			m_cardID = new CardUniqueID();
		}
		/// <summary>
		/// Creates CardInfo with the card unique ID parsed from cardnum, 
		/// assuming it was string in the format "cardcode/issue/facility".
		/// </summary>
		/// <param name="cardnum"></param>
		public CardInfo(string cardnum)
		{
			m_cardID = new CardUniqueID(cardnum);
		}
		/// <summary>
		/// Creates constructor from the copy of given CardUniqueID.
		/// </summary>
		/// <param name="id"></param>
		public CardInfo(CardUniqueID id)
		{
			// A null id throws in the CardUniqueID copy constructor.
			m_cardID = new CardUniqueID(id); //create copy
		}

		GmsDateTime m_lastModifiedAt;
		public GmsDateTime LastModifiedAt
		{
			get{ return m_lastModifiedAt; }
			set { m_lastModifiedAt = value; }
		}

		string m_lastModifiedBy;
		public string LastModifiedBy
		{
			get{ return m_lastModifiedBy; }
			set { m_lastModifiedBy = value; }
		}

		private CardUniqueID m_cardID = null;
		/// <summary>
		/// Card Unique ID.
		/// </summary>
		public CardUniqueID CardID
		{
			get { return m_cardID; }
		}

		private string m_PIN = string.Empty;
		public string PIN
		{
			get { return m_PIN; }
			set { m_PIN = value; }
		}

		private string m_duressPIN = string.Empty;
		public string DuressPIN
		{
			get { return m_duressPIN; }
			set { m_duressPIN = value; }
		}

		private CardUserFlags m_userFlags = null;
		public CardUserFlags  UserFlags
		{
			get 
			{
				if(m_userFlags == null) m_userFlags = new CardUserFlags(0, 0);
				return m_userFlags; 
			}
			set	{ m_userFlags = value; }
		}

		private ulong m_printedNo	= 0;
		public ulong PrintedNo
		{
			get	{ return m_printedNo; }
			set{ m_printedNo = value; }
		}

		private CardStatusType m_cardStatus = null;
		public CardStatusType CardStatus
		{
			get 
			{
				if(m_cardStatus == null) m_cardStatus = new CardStatusType(CardStatusType.tReservedStatusIDs.eValidCard);
				return m_cardStatus;  
			}
			set	{ m_cardStatus = value; }
		}

		private NamedID m_cardType = null;
		public NamedID CardType
		{
			get 
			{
				// Default card type uses ID 0, so two defaults compare equal by ID.
				if(m_cardType == null) m_cardType = new NamedID(NamedIDType.eCardType, 0);
				return m_cardType; 
			}
			set	{ m_cardType = value; }
		}

		private NamedID m_userType = null;
		public NamedID UserType
		{
			get 
			{
				// Default user type has an undefined ID and an empty name, so two defaults compare
				// as not equal.
				if(m_userType == null) m_userType = new NamedID(NamedIDType.eUserType, NamedID.UNDEFINED_ID);
				return m_userType; 
			}
			set { m_userType = value;  }
		}

		private GmsDateTime m_validFrom = new GmsDateTime(DateTime.Today);
		public GmsDateTime ValidFrom
		{
			get	
			{ 
				if(m_validFrom == null) m_validFrom = new GmsDateTime(DateTime.Today);
				return m_validFrom; 
			}
			set { m_validFrom = value; }
		}

		private GmsDateTime m_validTill = new GmsDateTime(DateTime.Today);
		public GmsDateTime ValidTill
		{
			get 
			{ 
				if(m_validTill == null) m_validTill = new GmsDateTime(DateTime.Today);
				return m_validTill; 
			}
			set { m_validTill = value; }
		}

		/// <summary>
		/// Card unque ID of a "Linked Parent" card.
		/// </summary>
		private CardUniqueID m_linkedCardsParent	= null;
		public CardUniqueID LinkedParent
		{
			get { return m_linkedCardsParent; }
			set	        { m_linkedCardsParent = value;	}
		}

		/// <summary>
		/// Only used for a temporary card, this contains the cards ID.
		/// </summary>
		private CardUniqueID m_tempCardID = null;
		public CardUniqueID TemporaryCardID
		{
			get { return m_tempCardID; }
			set	    { m_tempCardID = value;	}
		}

		/// <summary>
		/// Only used for a temporary card, this contains the card ID of the Master card.
		/// </summary>
		private CardUniqueID m_masterCardID = null;
		public CardUniqueID MasterCardID
		{
			get { return m_masterCardID; }
			set	    { m_masterCardID = value;	}
		}

		private ReadersAndFloorsAccess m_access = new ReadersAndFloorsAccess();
		public ReadersAndFloorsAccess Access
		{
			get 
			{ 
				if(m_access == null) m_access = new ReadersAndFloorsAccess();
				return m_access; 
			}
			set { m_access = value;  }
		}

		// --------------
		// Static methods
		// --------------

		/// <summary>
		/// Overriden for convenience function for comparing to null.
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public override bool Equals(System.Object obj)
		{
			return  obj is CardInfo && (this == (CardInfo)obj);
		}

		/// <summary>
		/// Overrides default equality operator to make on-the-fly comparison on right side argument null convenient.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator==(CardInfo x, CardInfo y)
		{
			if((object)x == null && (object)y == null) return true;
			if((object)x == null || (object)y == null) return false;
			bool infoEqual = true;
			bool accessEqual = true;
			// Compare always writes both flags, so their starting values do not affect the
			// outcome.
			x.Compare(y, ref infoEqual, ref accessEqual);

			return !infoEqual && !accessEqual;
		}

		/// <summary>
		/// Overrides default non-equality operator to make on-the-fly comparison on right side argument null convenient.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator!=(CardInfo x, CardInfo y)
		{
			return !(x==y);
		}

		/// <summary>
		/// Helper method to compare two pins: if both pins are empty "", they are obviously equal, and we'll return true.
		/// If  pin1 is "" and pin2 "00000000" or visa versa, they are still equal, otherwise - compare numbers.
		/// </summary>
		/// <param name="pin1"></param>
		/// <param name="pin2"></param>
		/// <returns></returns>
		bool CompareTwoPins(string pin1, string pin2)
		{
			// Equal strings, including two nulls, match before any parsing. Otherwise "" matches
			// "00000000", and numeric values are compared after that, so "0042" matches "42".
			if(pin1 == pin2) return true;
			if(pin1 == "" && pin2 == "00000000") return true;
			if(pin2 == "" && pin1 == "00000000") return true;
			if(pin1 == "" || pin2 == "") return false;
			// Non-numeric text, or values outside the int range, make Convert.ToInt32 throw
			// instead of returning false.
			if(Convert.ToInt32(pin1) == Convert.ToInt32(pin2)) return true;
			return false;
		}

		/// <summary>
		/// Helper method to compare separately pieces of information in CardInfo to check if it has been changed.
		/// </summary>
		/// <param name="other"></param>
		/// <param name="bInfoChanged"></param>
		/// <param name="bAccessChanged"></param>
		public void Compare(CardInfo other, ref bool bInfoChanged, ref bool bAccessChanged)
		{
			// Fields are compared raw rather than through the lazy getters, so no defaults are
			// created by comparing. Card ID, linked, temporary and master IDs, and the
			// last-modified data are not part of either flag.
			bool pinNotChanged = CompareTwoPins(m_PIN, other.m_PIN);
			bool duressPinNotChanged = CompareTwoPins(m_duressPIN, other.m_duressPIN);
			bool framesNotChanged = m_userFlags == other.m_userFlags;
			bool printedNumNotChanged = m_printedNo == other.m_printedNo;
			bool statusNotChanged = m_cardStatus == other.m_cardStatus;
			bool typeNotChanged = m_cardType == other.m_cardType;
			bool userTypeNotChanged = m_userType == other.m_userType;
			bool validFromNotChanged = m_validFrom == other.m_validFrom;
			bool validTillNotChanged = m_validTill == other.m_validTill;

			bool basicInfoNotChanged = pinNotChanged && duressPinNotChanged && framesNotChanged && printedNumNotChanged &&
									   statusNotChanged && typeNotChanged && userTypeNotChanged && validFromNotChanged && validTillNotChanged;

			bInfoChanged = !basicInfoNotChanged;
			// Access changes are reported separately from card details, so callers can tell which
			// of the two changed.
			bAccessChanged = !(m_access == other.m_access);
		}

		/// <summary>
		/// Creates a copy of the card information; the card ID and the linked, temporary and master card IDs are not copied.
		/// </summary>
		/// <returns></returns>
		public object Clone()
		{
			CardInfo ci = new CardInfo();
			// Both copies share these GmsDateTime instances rather than separate copies.
			ci.ValidFrom = ValidFrom;
			ci.ValidTill = ValidTill;
			ci.PIN = (string)m_PIN.Clone();
			ci.DuressPIN = (string)m_duressPIN.Clone();
			// Flags are rebuilt from their two values, so the copy does not share the
			// CardUserFlags object.
			if(m_userFlags != null)	ci.UserFlags = new CardUserFlags(m_userFlags.Flags1, m_userFlags.Flags2);
			ci.PrintedNo = m_printedNo;
			if(m_cardStatus != null) ci.CardStatus = (CardStatusType)m_cardStatus.Clone();
			if(m_cardType != null) ci.CardType = (NamedID)m_cardType.Clone();
			if(m_userType != null) ci.UserType = (NamedID)m_userType.Clone();
			// we save and restore passport access, if exists
			if(m_access != null)
			{
				// There are 8 regular GAG and FAG passport slots. Each one that is set is copied
				// into a new Passport, and empty slots keep the new instance's defaults.
				for(int i=0;i<8;i++)
				{
					if(m_access.GetGagPassport(i) != null) ci.Access.SetGagPassport(i, new Passport(m_access.GetGagPassport(i)));
					if(m_access.GetFagPassport(i) != null) ci.Access.SetFagPassport(i, new Passport(m_access.GetFagPassport(i)));
				}

				// There are 4 temporary slots, each with GAG and FAG passports and start and end
				// dates. The dates are passed over as returned, not copied.
				for(int i=0;i<4;i++)
				{
					if(m_access.GetTempGagPassport(i) != null) ci.Access.SetTempGagPassport(i, new Passport(m_access.GetTempGagPassport(i)));
					if(m_access.GetTempFagPassport(i) != null) ci.Access.SetTempFagPassport(i, new Passport(m_access.GetTempFagPassport(i)));
					if(m_access.GetStartTempDate(i) != null) ci.Access.SetStartTempDate(i, m_access.GetStartTempDate(i));
					if(m_access.GetEndTempDate(i) != null) ci.Access.SetEndTempDate(i, m_access.GetEndTempDate(i));
				}
			}
			return ci;
		}
	}
}
