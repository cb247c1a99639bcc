/*
 * Panel record serialized by the data contract serializer in the DTUService DataContracts
 * namespace, as plain get/set properties over private fields with Order fixing element sequence 0
 * to 7. It nests a PwChannel, a PwSite and a list of PwTimeZone, so one serialized panel can carry
 * its site (which in turn holds a workstation) and its time zones with their schedules.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// Panel Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwPanel
	{
		#region Fields

		private string mPanelID;
		private string mDescription;
		private string mLocation;
		private int mAddress;
		private bool mInstalled;
		private PwChannel mPwChannel;
		private PwSite mPwSite;
		private List<PwTimeZone> mPwTimeZones;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		[DataMember(Order = 0)]
		public string PanelID
		{
			get { return mPanelID; }
			set { mPanelID = value; }
		}

		[DataMember(Order = 1)]
		public string Description
		{
			get { return mDescription; }
			set { mDescription = value; }
		}

		[DataMember(Order = 2, EmitDefaultValue=false)]
		public string Location
		{
			get { return mLocation; }
			set { mLocation = value; }
		}

		/// <summary>
		/// EmitDefaultValue=false on an int means an Address of 0 is left out of the output;
		/// reading a message without the element gives 0 again.
		/// </summary>
		[DataMember(Order = 3, EmitDefaultValue = false)]
		public int Address
		{
			get { return mAddress; }
			set { mAddress = value; }
		}

		[DataMember(Order = 4)]
		public bool Installed
		{
			get { return mInstalled; }
			set { mInstalled = value; }
		}

		[DataMember(Order = 5, EmitDefaultValue = false)]
		public PwChannel Channel
		{
			get { return mPwChannel; }
			set { mPwChannel = value; }
		}

		[DataMember(Order = 6, EmitDefaultValue = false)]
		public PwSite Site
		{
			get { return mPwSite; }
			set { mPwSite = value; }
		}

		[DataMember(Order = 7, EmitDefaultValue = false)]
		public List<PwTimeZone> TimeZones
		{
			get { return mPwTimeZones; }
			set { mPwTimeZones = value; }
		}

		#endregion

		#region Methods

		#endregion
	}

}
