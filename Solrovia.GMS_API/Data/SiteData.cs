/*
 * Serializable records for sites, key holders, staff members and key-holder searches, passed
 * between callers and the GMS command and reply classes. Only KeyHolderUniqueID holds logic: it
 * turns "site/area/contact" text into a SiteRef and a contact number, and writes them back
 * zero-padded, the form the key-holder commands put in their XML.
 */
using System;

namespace Solrovia.GMS_API.Data
{
	/// <summary>A site and one of its areas.</summary>
	[Serializable]
	public class SiteRef
	{
		public SiteRef(ushort siteID, byte areaID)
		{
			SiteID = siteID;
			AreaID = areaID;
		}

		public ushort SiteID { get; }
		public byte AreaID { get; }
	}

	/// <summary>A key holder of a site area, written "site/area/contact" (e.g. "00012/001/003").</summary>
	[Serializable]
	public class KeyHolderUniqueID
	{
		/// <summary>
		/// Splits on '/' and parses the first three parts as site (ushort), area (byte) and contact
		/// (byte); parts after the third are ignored. Fewer than three parts throws
		/// IndexOutOfRangeException, non-digits throw FormatException, and an area or contact above
		/// 255 throws OverflowException.
		/// </summary>
		public KeyHolderUniqueID(string id)
		{
			string[] parts = id.Split('/');
			SiteReference = new SiteRef(ushort.Parse(parts[0]), byte.Parse(parts[1]));
			ContactNo = byte.Parse(parts[2]);
		}

		public SiteRef SiteReference { get; }
		public byte ContactNo { get; }

		public override string ToString()
		{
			// Pads to 5, 3 and 3 digits, which always hold the full ushort and byte ranges, so
			// "12/1/3" parses and writes back as "00012/001/003".
			return SiteReference.SiteID.ToString("D5") + "/" + SiteReference.AreaID.ToString("D3") + "/" + ContactNo.ToString("D3");
		}
	}

	/// <summary>A key holder as GMS holds it.</summary>
	[Serializable]
	public class KeyHolderInfo
	{
		public KeyHolderInfo(KeyHolderUniqueID keyHolderID) { KeyHolderID = keyHolderID; }

		public KeyHolderUniqueID KeyHolderID { get; }
		public string Name { get; set; } = "";
		public string Position { get; set; } = "";
		public ushort StaffID { get; set; }
	}

	/// <summary>A staff member (a person who can be made key holder).</summary>
	[Serializable]
	public class StaffInfo
	{
		public StaffInfo(string staffID) { StaffID = staffID; }

		public string StaffID { get; }
		public string Name { get; set; } = "";
		public string Position { get; set; } = "";
		public string Street { get; set; } = "";
		public string City { get; set; } = "";
		public string State { get; set; } = "";
		public string ZIP { get; set; } = "";
		public string HomePhone { get; set; } = "";
		public string WorkPhone { get; set; } = "";
		public string MobilePhone { get; set; } = "";
		public string VerificationCode { get; set; } = "";
	}
}

namespace Solrovia.GMS_API.Data.KeyHolderSearch
{
	[Serializable]
	public class KeyHolderSearchCriteria
	{
		public string Name { get; set; } = String.Empty;
		public string Position { get; set; } = String.Empty;
		public KeyHolderUniqueID KeyHolderID { get; set; }
	}

	[Serializable]
	public class KeyHolderSearchResultEntry
	{
		public KeyHolderSearchResultEntry(KeyHolderUniqueID keyHolderID, string name, string position)
		{
			KeyHolderID = keyHolderID;
			Name = name;
			Position = position;
		}

		public KeyHolderUniqueID KeyHolderID { get; }
		public string Name { get; }
		public string Position { get; }
	}
}
