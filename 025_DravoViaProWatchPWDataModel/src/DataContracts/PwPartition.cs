/*
 * Partition record of an ID and a description, serialized as a data contract with PartitionID
 * written before Description.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// Partition Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwPartition
	{
		#region Fields

		private string mPartitionID;
		private string mDescription;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		/// <summary>
		/// No EmitDefaultValue is set, so a null PartitionID is still written, as a nil element.
		/// </summary>
		[DataMember(Order = 0)]
		public string PartitionID
		{
			get { return mPartitionID; }
			set { mPartitionID = value; }
		}

		[DataMember(Order = 1)]
		public string Description
		{
			get { return mDescription; }
			set { mDescription = value; }
		}

		#endregion

		#region Methods

		#endregion
	}

	
}
