/*
 * Holds one LINQ to SQL result row for a site: a SmallInt site id, a check-in flag and a SmallInt
 * count of access deactivation hours. Each value is filled into its Storage field.
 */
namespace TelmeVan.Premisys {

	public class ID_SiteReadResult
	{
		private short _SITE_ID;
		
		private bool _CheckInRequired;
		
		private short _AccessDeactivationHours;
		
		public ID_SiteReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
		{
			get
			{
				return this._SITE_ID;
			}
			set
			{
				if ((this._SITE_ID != value))
				{
					this._SITE_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CheckInRequired", DbType="Bit NOT NULL")]
		public bool CheckInRequired
		{
			get
			{
				return this._CheckInRequired;
			}
			set
			{
				if ((this._CheckInRequired != value))
				{
					this._CheckInRequired = value;
				}
			}
		}
		
		/// <summary>
		/// SmallInt maps to short, so the hours value ranges from -32768 to 32767; the class does
		/// not reject negatives.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessDeactivationHours", DbType="SmallInt NOT NULL")]
		public short AccessDeactivationHours
		{
			get
			{
				return this._AccessDeactivationHours;
			}
			set
			{
				if ((this._AccessDeactivationHours != value))
				{
					this._AccessDeactivationHours = value;
				}
			}
		}
	}
}
