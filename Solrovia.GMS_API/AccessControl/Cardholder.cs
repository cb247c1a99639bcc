/*
 * Holds a cardholder's personal details, contact data and user-defined fields as mutable records.
 * Each of them can be cloned. PersonalDetail and ContactInformation clone shallowly. UserFields
 * also copies its array, so the copy's fields can change without touching the original.
 */
using System;

namespace Solrovia.GMS_API.AccessControl.Cardholder
{
	[Serializable]
	public class PersonalDetail : ICloneable
	{
		public string FirstName { get; set; } = "";
		public string MiddleName { get; set; } = "";
		public string LastName { get; set; } = "";
		public string PersonalID { get; set; } = "";
		/// <summary>
		/// DOB starts at day 0, which GmsDateTime treats as no date.
		/// </summary>
		public GmsDateTime DOB { get; set; } = new GmsDateTime(0);
		/// <summary>
		/// Title and Department start as NamedID values of their own kind with 0.
		/// </summary>
		public NamedID Title { get; set; } = new NamedID(NamedIDType.ePersonTitle, 0);
		public NamedID Department { get; set; } = new NamedID(NamedIDType.eDepartment, 0);

		/// <summary>
		/// The copy shares the DOB, Title and Department objects with the original; the strings
		/// cannot be changed in place, so sharing them has no effect.
		/// </summary>
		public object Clone() { return MemberwiseClone(); }
	}

	[Serializable]
	public class ContactInformation : ICloneable
	{
		public string Street { get; set; } = "";
		public string City { get; set; } = "";
		public string State { get; set; } = "";
		public string ZIP { get; set; } = "";
		public string HomePhoneNo { get; set; } = "";
		public string OfficePhoneNo { get; set; } = "";
		public string OfficeExtension { get; set; } = "";

		/// <summary>
		/// Every member is a string, so changing a field on the shallow copy never affects the
		/// original.
		/// </summary>
		public object Clone() { return MemberwiseClone(); }
	}

	/// <summary>The 16 user-defined fields; the first one holds the CDF file name.</summary>
	[Serializable]
	public class UserFields : ICloneable
	{
		public string FreeText { get; set; } = "";
		/// <summary>
		/// The elements start as null rather than empty strings, unlike FreeText and the other
		/// records' defaults.
		/// </summary>
		public string[] Fields { get; private set; } = new string[16];

		/// <summary>
		/// Each property maps to one array slot: CdfFilename is index 0 and FieldN is index N-1, so
		/// Field16 is index 15.
		/// </summary>
		public string CdfFilename { get { return Fields[0]; } set { Fields[0] = value; } }
		public string Field2 { get { return Fields[1]; } set { Fields[1] = value; } }
		public string Field3 { get { return Fields[2]; } set { Fields[2] = value; } }
		public string Field4 { get { return Fields[3]; } set { Fields[3] = value; } }
		public string Field5 { get { return Fields[4]; } set { Fields[4] = value; } }
		public string Field6 { get { return Fields[5]; } set { Fields[5] = value; } }
		public string Field7 { get { return Fields[6]; } set { Fields[6] = value; } }
		public string Field8 { get { return Fields[7]; } set { Fields[7] = value; } }
		public string Field9 { get { return Fields[8]; } set { Fields[8] = value; } }
		public string Field10 { get { return Fields[9]; } set { Fields[9] = value; } }
		public string Field11 { get { return Fields[10]; } set { Fields[10] = value; } }
		public string Field12 { get { return Fields[11]; } set { Fields[11] = value; } }
		public string Field13 { get { return Fields[12]; } set { Fields[12] = value; } }
		public string Field14 { get { return Fields[13]; } set { Fields[13] = value; } }
		public string Field15 { get { return Fields[14]; } set { Fields[14] = value; } }
		public string Field16 { get { return Fields[15]; } set { Fields[15] = value; } }

		public object Clone()
		{
			UserFields copy = (UserFields)MemberwiseClone();
			// Without this line, the copy and the original would share one array, and setting a
			// field on either would change both.
			copy.Fields = (string[])Fields.Clone();
			return copy;
		}
	}
}
