/*
 * Site record with ID, description and an optional PwWorkstation, serialized as a data contract in
 * the order SiteID, Description, Workstation; PwPanel holds it as its Site.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// Site Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwSite
	{
		#region Fields

		private string mSiteID;
		private string mDescription;
		private PwWorkstation mPwWorkstation;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		[DataMember(Order = 0)]
		public string SiteID
		{
			get { return mSiteID; }
			set { mSiteID = value; }
		}

		[DataMember(Order = 1)]
		public string Description
		{
			get { return mDescription; }
			set { mDescription = value; }
		}

		/// <summary>
		/// EmitDefaultValue=false drops the Workstation element when it is null instead of writing
		/// a nil element.
		/// </summary>
		[DataMember(Order = 2, EmitDefaultValue = false)]
		public PwWorkstation Workstation
		{
			get { return mPwWorkstation; }
			set { mPwWorkstation = value; }
		}

		#endregion

		#region Methods

		#endregion
	}

}
