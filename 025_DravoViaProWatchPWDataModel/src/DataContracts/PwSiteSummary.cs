/*
 * Summary row holding an item's ID, description, count and PwHardware.pwResource value, serialized
 * as a data contract.
 */
using System.Runtime.Serialization;
using DravoVia.ProWatch.PWDataModel;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// GetItemSummary Data Contract - Used in GetSiteSummary & Panel & Sub-panel
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwSiteSummary
	{
		#region Fields

		private string mItemID;
		private string mItemDesc;
		private int mItemCount;
        private PwHardware.pwResource mPWResource;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		/// <summary>
		/// Orders here start at 1 rather than 0; only their relative sequence sets element order,
		/// so ItemID is still written first.
		/// </summary>
		[DataMember(Order = 1)]
		public string ItemID
		{
			get { return mItemID; }
			set { mItemID = value; }
		}

		[DataMember(Order = 2)]
		public string ItemDesc
		{
			get { return mItemDesc; }
			set { mItemDesc = value; }
		}

		[DataMember(Order = 3)]
		public int ItemCount
		{
			get { return mItemCount; }
			set { mItemCount = value; }
		}

		/// <summary>
		/// Neither this member nor ItemCount sets EmitDefaultValue=false, so both are written even
		/// at their default values, such as a count of 0.
		/// </summary>
		[DataMember(Order = 4)]
		public PwHardware.pwResource PWResource
		{
			get { return mPWResource; }
			set { mPWResource = value; }
		}
		#endregion

		#region Methods
		
		#endregion
	}

}
