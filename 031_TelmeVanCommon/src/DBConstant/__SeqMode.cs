namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Sequence mode
	/// </summary>
	public class __SeqMode
	{
		/// <summary>
		/// Table SeqMode
		/// </summary>
		public const string TableSeqMode = "SeqMode";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPCreateMaxTrigger = "ID_CreateMaxSequenceTrigger";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPCreateReUseTrigger = "ID_CreateReUseTrigger";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPDeleteReuseTrigger = "ID_DeleteReUseSequenceTrigger";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPDeleteMaxTrigger = "ID_DeleteMaxSequenceTrigger";

		/// <summary>
		/// Retrieve all the sequnce types
		/// </summary>
		public const string SPReadSeqMode = "ID_SeqModeRead";

		/// <summary>
		/// Create FieldSeqType row
		/// </summary>
		public const string SPCreateSeqFieldType = "ID_FieldSeqTypeCreate";

		/// <summary>
		/// Retrieve FieldSeqTypes by table and field
		/// </summary>
		public const string SPReadSeqFieldType = "ID_FieldSeqTypeRead";

		/// <summary>
		/// Update the FieldSeqType assoiated with the table and field
		/// </summary>
		public const string SPUpdateSeqFieldType = "ID_FieldSeqTypeUpdate";

		/// <summary>
		/// Delete the FieldSeqType assoiated with the table and field
		/// </summary>
		public const string SPDeleteSeqFieldType = "ID_FieldSeqTypeDelete";

		/// <summary>
		/// Get the current max value for the given field.
		/// </summary>
		public const string SPSeqMaxValue = "ID_SeqFieldMaxValue";

		/// <summary>
		/// SeqMode Type Parameter.
		/// </summary>
		public const string SPParamSeqModeID = "@SeqMode_ID";

		/// <summary>
		/// Table column name
		/// </summary>
		public const string ColumnTable = "TableName";

		/// <summary>
		/// Field name
		/// </summary>
		public const string ColumnField = "FieldName";

		/// <summary>
		/// Max column value
		/// </summary>
		public const string ParamMax = "MAX_VALUE";

		/// <summary>
		/// Column SeqModeID
		/// </summary>
		public const string ColumnSeqModeID = "SeqMode_ID";

		/// <summary>
		/// Column Name
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Column Description
		/// </summary>
		public const string ColumnDescription = "Description";
	}
}
