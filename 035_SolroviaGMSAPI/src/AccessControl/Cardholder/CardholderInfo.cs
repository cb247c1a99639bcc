using System;

namespace Solrovia.GMS_API.AccessControl.Cardholder
{
	/// <summary>
	/// Serializable class to represent cardholder information.
	/// </summary>
	[Serializable]
	public class CardholderInfo : ICloneable
	{
		/// <summary>
		/// Default constructor.
		/// </summary>
		public CardholderInfo()
		{
		}

		// --------------
		// Static methods
		// --------------

		/// <summary>
		/// Override for the == operator because additional checks need to be made when comparing to null:
		/// CardholderInfo overrides equality test for convenience.
		/// </summary>
		/// <param name="otherCardholderInfo"></param>
		/// <returns>flag indicating whether objects are equal.</returns>
		public override bool Equals(System.Object otherCardholderInfo)
		{
			// Other types, and null, give false. A matching type goes through operator==.
			return otherCardholderInfo is CardholderInfo && (this == (CardholderInfo)otherCardholderInfo);
		}

		/// <summary>
		/// Equality operator for comparing with another CardholderInfo.
		/// </summary>
		/// <param name="x">left hand side of comparison.</param>
		/// <param name="y">right hand side of comparison.</param>
		/// <returns>flag indicating whether objects are equal.</returns>
		public static bool operator==(CardholderInfo x, CardholderInfo y)
		{
			if((object)x == null && (object)y == null) return true;
			if((object)x == null || (object)y == null) return false;

			// Compares the backing fields directly, so the lazy getters never run during
			// comparison and unset parts stay null. LastModifiedBy and LastModifiedAt are not
			// compared, so audit data alone never makes two cardholders differ.
			if(x.m_personalDetail != y.m_personalDetail) return false;
			if(x.m_contactInfo != y.m_contactInfo) return false;
			if(x.m_userFields != y.m_userFields) return false;

			return true;
		}

		/// <summary>
		/// Non-equality operator for comparing with another CardholderInfo.
		/// </summary>
		/// <param name="x">left hand side of comparison.</param>
		/// <param name="y">right hand side of comparison.</param>
		/// <returns>flag indicating whether objects are not equal</returns>
		public static bool operator!=(CardholderInfo x, CardholderInfo y)
		{
			return !(x == y);
		}

		// --------------
		// Instance methods
		// --------------

		private PersonalDetail m_personalDetail = null;
		public PersonalDetail PersonalDetails
		{
			get 
			{
				// Reading never returns null. Setting null is allowed, and the next read creates
				// an empty PersonalDetail.
				if(m_personalDetail == null) m_personalDetail = new PersonalDetail();
				return m_personalDetail;
			}
			set { m_personalDetail = value; }
		}

		private ContactInformation m_contactInfo = null;
		public ContactInformation ContactInfo
		{
			get 
			{
				if(m_contactInfo == null) m_contactInfo = new ContactInformation();
				return m_contactInfo;
			}
			set { m_contactInfo = value; }
		}

		private UserFields m_userFields = null;
		public UserFields UserFields
		{
			get 
			{
				if (m_userFields == null) m_userFields = new UserFields();
				return m_userFields;
			}
			set { m_userFields = value; }
		}

		private string m_LastModifiedBy = string.Empty;
		public string LastModifiedBy
		{
			get { return m_LastModifiedBy; }
			set { m_LastModifiedBy = value; }
		}

		private GmsDateTime m_LastModifiedAt = null;
		public GmsDateTime LastModifiedAt
		{
			get { return m_LastModifiedAt; }
			set { m_LastModifiedAt = value; }
		}

		/// <summary>
		/// Methods to create copy of CardholderInfo. Does not deep copy all data inside CardholderInfo.
		/// </summary>
		/// <returns>copy of the CardholderInfo</returns>
		public object Clone()
		{
			// Only the three detail parts are copied. LastModifiedBy and LastModifiedAt keep their
			// defaults in the copy, and parts that were never created stay null rather than being
			// created.
			CardholderInfo ch = new CardholderInfo();
			if(m_personalDetail != null)	ch.PersonalDetails = (PersonalDetail)m_personalDetail.Clone();
			if(m_contactInfo != null)		ch.ContactInfo = (ContactInformation)m_contactInfo.Clone();
			if(m_userFields != null)		ch.UserFields = (UserFields)m_userFields.Clone();
			return ch;
		}
	}
}
