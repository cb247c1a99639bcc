namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Reader description
	/// </summary>
	public class __Reader
	{
		/// <summary>
		/// Description
		/// </summary>
		public const string TableReader = "Reader";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPCreateReader = "ID_ReaderCreate";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPReadReader = "ID_ReaderRead";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPUpdateReader = "ID_ReaderUpdate";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPDeleteReader = "ID_ReaderDelete";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamReaderID = "@Reader_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSIOID = "@SIO_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSCPID = "@SCP_ID";

		/// <summary>
		/// SP param MercuryReaderIndex
		/// </summary>
		public const string SPParamMercuryReaderIndex = "@Mercury_Reader_Index";

		/// <summary>
		/// SP param KeypadModeID
		/// </summary>
		public const string SPParamKeypadModeID = "@KeypadMode_ID";

		/// <summary>
		/// SP param LEDDriveModeID
		/// </summary>
		public const string SPParamLEDDriveModeID = "@LEDDriveMode_ID";

		/// <summary>
		/// SP param CardDataFormatFlags
		/// </summary>
		public const string SPParamCardDataFormatFlags = "@CardDataFormatFlags";

		/// <summary>
		/// SP param BaudRate.
		/// </summary>
		public const string SPParamOsdpBaudRate = "@OSDP_BaudRate";

		/// <summary>
		/// SP param Address.
		/// </summary>
		public const string SPParamOsdpAddress = "@OSDP_Address";

		/// <summary>
		/// SP param SecureMode.
		/// </summary>
		public const string SPParamOsdpSecureMode = "@OSDP_SecureMode";

		/// <summary>
		/// SP param Tracing.
		/// </summary>
		public const string SPParamOsdpTracing = "@OSDP_Tracing";

		/// <summary>
		/// SP param Mode
		/// </summary>
		public const string SPParamMode = "@Mode";

		/// <summary>
		/// SP param CurID
		/// </summary>
		public const string SPParamCurID = "@Cur_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnReaderID = "Reader_ID";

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
		public const string ColumnSIOTypeID = "SIOType_ID";

		/// <summary>
		/// Column MercuryReaderIndex
		/// </summary>
		public const string ColumnMercuryReaderIndex = "Mercury_Reader_Index";

		/// <summary>
		/// Column KeypadModeID
		/// </summary>
		public const string ColumnKeypadModeID = "KeypadMode_ID";

		/// <summary>
		/// Column LEDDriveModeID
		/// </summary>
		public const string ColumnLEDDriveModeID = "LEDDriveMode_ID";

		/// <summary>
		/// Columnn OsdpBaudRate
		/// </summary>
		public const string ColumnOsdpBaudRate = "OSDP_BaudRate";

		/// <summary>
		/// Column OsdpAddress
		/// </summary>
		public const string ColumnOsdpAddress = "OSDP_Address";

		/// <summary>
		/// Column OsdpSecureMode
		/// </summary>
		public const string ColumnOsdpSecureMode = "OSDP_SecureMode";

		/// <summary>
		/// Column OsdpTracing
		/// </summary>
		public const string ColumnOsdpTracing = "OSDP_Tracing";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnCardDataFormatFlags = "CardDataFormatFlags";
	}
}
