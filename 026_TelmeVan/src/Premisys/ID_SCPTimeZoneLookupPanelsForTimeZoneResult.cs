/*
 * Holds one LINQ to SQL result row of a nullable SCP_ID plus nullable Name and Description
 * strings, each written straight into its field through Storage.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	public class ID_SCPTimeZoneLookupPanelsForTimeZoneResult
	{
		private System.Nullable<int> _SCP_ID;

		private string _Name;

		private string _Description;

		public ID_SCPTimeZoneLookupPanelsForTimeZoneResult()
		{
		}

		/// <summary>
		/// SCP_ID is a nullable Int here, unlike the non-null SmallInt short in
		/// ID_SCPSummaryResult. Matching the two needs a widening conversion and a null check.
		/// </summary>
		[Column(Storage="_SCP_ID", DbType="Int")]
		public System.Nullable<int> SCP_ID
		{
			get
			{
				return this._SCP_ID;
			}
			set
			{
				if ((this._SCP_ID != value))
				{
					this._SCP_ID = value;
				}
			}
		}

		[Column(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		[Column(Storage="_Description", DbType="NVarChar(255)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				if ((this._Description != value))
				{
					this._Description = value;
				}
			}
		}
	}
}
