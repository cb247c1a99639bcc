namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Site contains couple of parameters and bit data to store information of site.
	/// </summary>
	public class __Site
	{
		/// <summary>
		/// Title of table.
		/// </summary>
		public const string TableSite = "Site";

		/// <summary>
		/// SP create site
		/// </summary>
		public const string SPCreateSite = "ID_SiteCreate";
		
		/// <summary>
		/// SP read site
		/// </summary>
		public const string SPReadSite = "ID_SiteRead";
		
		/// <summary>
		/// SP update site
		/// </summary>
		public const string SPUpdateSite = "ID_SiteUpdate";
		
		/// <summary>
		/// SP delete site
		/// </summary>
		public const string SPDeleteSite = "ID_SiteDelete";

		/// <summary>
		/// SP lookup site
		/// </summary>
		public const string SPLookupSite = "ID_SiteLookup";

		/// <summary>
		/// Title of param.
		/// </summary>
		public const string SPParamSiteID = "@SITE_ID";

		/// <summary>
		/// Title of column.
		/// </summary>
		public const string ColumnSiteID = "SITE_ID";
	}
}
