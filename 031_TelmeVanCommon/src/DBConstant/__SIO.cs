namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Description
	/// </summary>
	public class __SIO
	{
		/// <summary>
		/// Description
		/// </summary>
		public const string TableSIO = "SIO";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPReadSIO = "ID_SIORead";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPCreateSIO = "ID_SIOCreate";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPUpdateSIO = "ID_SIOUpdate";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPDeleteSIO = "ID_SIODelete";

		/// <summary>
		/// Read the next sio,input, output, or reader information
		/// </summary>
		public const string SPReadNextSIO = "ID_NextSIORead";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSIOID = "@SIO_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSCPID = "@SCP_ID";

		/// <summary>
		/// SP param MercurySIOIndex
		/// </summary>
		public const string SPParamMercurySIOIndex = "@Mercury_SIO_Index";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSIOTypeID = "@SIOType_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamPort = "@Port";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamChannelOut = "@Channel_Out";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamChannelIn = "@Channel_In";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamPhysicalAddress = "@PhysicalAddress";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamMaxSIORetryCount = "@MaxSIORetryCount";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamNumOfSioNextIn = "@NumOfSioNextIn";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamNumOfSioNextOut = "@NumOfSioNextOut";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamNumOfSioNextRdr = "@NumOfSioNextRdr";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSisterSIOId = "@SisterSIO_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamReverse = "@Reverse";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamEnable = "@Enable";

		/// <summary>
		/// SP param SIO box mode of operation
		/// </summary>
		public const string SPParamMode = "@Mode";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSIOID = "SIO_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSCPID = "SCP_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSIOTypeID = "SIOType_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnPort = "Port";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnChannelOut = "Channel_Out";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnChannelIn = "Channel_In";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnPhysicalAddress = "PhysicalAddress";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnMaxSIORetryCount = "MaxSIORetryCount";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnNumOfNextSIOIn = "NumOfSioNextIn";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnNumOfNextSIOOut = "NumOfSioNextOut";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnNumOfNextSIORdr = "NumOfSioNextRdr";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSisterSIOID = "SisterSIO_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnFlags = "Reverse";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnEnable = "Enable";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnNumOfInputs = "InputCnt";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnNumOfOutputs = "OutputCnt";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnNumOfReaders = "ReaderCnt";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnIsPort1PIMOrGateway = "IsPort1PimOrGateway";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnIsPort2PIMOrGateway = "IsPort2PimOrGateway";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnIsPort1NineThousand = "IsPort1NineThousand";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnIsPort2NineThousand = "IsPort2NineThousand";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnIsPort1WiQGateway = "IsPort1WiQGateway";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnIsPort2WiQGateway = "IsPort2WiQGateway";
	}
}
