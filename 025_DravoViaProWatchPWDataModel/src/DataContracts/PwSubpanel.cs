/*
 * Subpanel record serialized as a data contract, carrying ID, description, location, address,
 * installed flag, firmware version and its parent PwPanel in element order 0 to 6. Because it
 * embeds a whole PwPanel, one serialized subpanel can also carry that panel's channel, site and
 * time zones.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// Subpanel Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwSubpanel
	{

		#region Fields

		private string mSubpanelID;
		private string mDescription;
		private string mLocation;
		private int mAddress;
		private bool mInstalled;
		private string mFIRMWARE_VERSION;
		private PwPanel mPwPanel;
	
		#endregion

		#region Constructors

		#endregion

		#region Properties

		 
		[DataMember(Order = 0)]
		public string SubpanelID
		{
			get { return mSubpanelID; }
			set { mSubpanelID = value; }
		}

		[DataMember(Order = 1)]
		public string Description
		{
			get { return mDescription; }
			set { mDescription = value; }
		}

		[DataMember(Order = 2, EmitDefaultValue = false)]
		public string Location
		{
			get { return mLocation; }
			set { mLocation = value; }
		}

		/// <summary>
		/// With EmitDefaultValue=false an Address of 0 is omitted from output; reading a message
		/// without it yields 0.
		/// </summary>
		[DataMember(Order = 3, EmitDefaultValue = false)]
		public int Address
		{
			get { return mAddress; }
			set { mAddress = value; }
		}

		/// <summary>
		/// Installed has no EmitDefaultValue setting, so false is still written.
		/// </summary>
		[DataMember(Order = 4)]
		public bool Installed
		{
			get { return mInstalled; }
			set { mInstalled = value; }
		}

		[DataMember(Order = 5, EmitDefaultValue = false)]
		public string FIRMWARE_VERSION
		{
			get { return mFIRMWARE_VERSION; }
			set { mFIRMWARE_VERSION = value; }
		}

		[DataMember(Order = 6, EmitDefaultValue = false)]
		public PwPanel Panel
		{
			get { return mPwPanel; }
			set { mPwPanel = value; }
		}
		#endregion

		#region Methods

		#endregion
	}


}
