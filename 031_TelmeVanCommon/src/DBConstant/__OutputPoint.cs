namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Names for the OutputPoint table and its procedures. The table is named "OutputPoint", but
	/// the procedures and the ID use the shorter "Output". Keep both spellings as they are. SIO_ID
	/// and SCP_ID use the same names as the Reader and SIO classes, so one value can be read from
	/// one result and passed to another procedure. Because these are const, rebuild dependent
	/// assemblies after any change.
	/// </summary>
	public class __OutputPoint
	{
		/// <summary>
		/// Despcription, name change for Tablename OutputPoint
		/// </summary>
		public const string TableOutputPoint = "OutputPoint";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string SPCreateOutput = "ID_OutputCreate";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string SPReadOutput = "ID_OutputRead";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string SPUpdateOutput = "ID_OutputUpdate";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string SPDeleteOutput = "ID_OutputDelete";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string SPParamOutputID = "@Output_ID";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string SPParamSIOID = "@SIO_ID";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string SPParamSCPID = "@SCP_ID";

		/// <summary>
		/// SP Param MercuryOutputIndex
		/// </summary>
		public const string SPParamMercuryOutputIndex = "@Mercury_Output_Index";

		/// <summary>
		/// SP param RelayModeId
		/// </summary>
		public const string SPParamRelayModeID = "@RelayMode_ID";

		/// <summary>
		/// SP param Mode
		/// </summary>
		public const string SPParamMode = "@Mode";

		/// <summary>
		/// SP param CurID
		/// </summary>
		public const string SPParamCurID = "@Cur_ID";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string ColumnOutputID = "Output_ID";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string ColumnSIOID = "SIO_ID";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string ColumnSIOTypeID = "SIOType_ID";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string ColumnSCPID = "SCP_ID";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string ColumnMercuryOutputIndex = "Mercury_OutPut_Index";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string ColumnRelayModeID = "RelayMode_ID";

		/// <summary>
		/// Despcription
		/// </summary>
		public const string ColumnName = "Name";
	}
}
