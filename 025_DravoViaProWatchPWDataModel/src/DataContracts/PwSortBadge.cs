/*
 * Badge sort specification holding a pwSortBadgeField, a free-text custom field name and a
 * pwSortAscDesc direction, serialized as a data contract.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// SortField Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwSortBadge
	{

		#region Fields

		private pwSortBadgeField mSortField;
		private string mCustomBadgeField;
		private pwSortAscDesc mSortAscDesc;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		/// <summary>
		/// IsRequired=true makes deserialization throw if SortField is missing from the incoming
		/// message.
		/// </summary>
		[DataMember(Order = 0, IsRequired = true)]
		public pwSortBadgeField SortField
		{
			get { return mSortField; }
			set { mSortField = value; }
		}

		/// <summary>
		/// CustomBadgeField is a plain string alongside the enum; nothing in this class links the
		/// two values.
		/// </summary>
		[DataMember(Order = 1)]
		public string CustomBadgeField
		{
			get { return mCustomBadgeField; }
			set { mCustomBadgeField = value; }
		}

		
		[DataMember(Order = 2)]
		public pwSortAscDesc SortAscDesc
		{
			get { return mSortAscDesc; }
			set { mSortAscDesc = value; }
		}


		#endregion

		#region Methods

		#endregion
	}

}
