/*
 * Workstation record of ID and description, serialized as a data contract and nested in PwSite;
 * with no Order given, Description is written before WorkstationID by alphabetical ordering.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// Workstation Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwWorkstation
	{
		#region Fields

		private string mWorkstationID;
		private string mDescription;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		[DataMember]
		public string WorkstationID
		{
			get { return mWorkstationID; }
			set { mWorkstationID = value; }
		}


		[DataMember]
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
