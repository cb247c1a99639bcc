/*
 * Card sort specification with a required pwSortCardField and a pwSortAscDesc direction,
 * serialized as a data contract; it matches PwSortBadge minus the custom field name.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// CardholderSortField Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwSortCard
	{
		#region Fields

		private pwSortCardField mSortField;
		private pwSortAscDesc mSortAscDesc;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		[DataMember(Order = 0, IsRequired = true)]
		public pwSortCardField SortField
		{
			get { return mSortField; }
			set { mSortField = value; }
		}

		/// <summary>
		/// SortAscDesc is not required, so a message that omits it leaves the enum at its default
		/// value.
		/// </summary>
		[DataMember(Order = 1)]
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
