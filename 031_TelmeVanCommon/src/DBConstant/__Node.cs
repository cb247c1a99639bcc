namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Shared names for the Node table, its create, read, update, delete and modified stored
	/// procedures, their parameters and their result columns. Parameter names carry a leading '@'
	/// and must match the procedure declarations exactly. Column names have no '@' and must match
	/// the result set. A node points at its parent through the Parent_UI_ID and Parent_Node_ID
	/// pair. These are const fields, so other assemblies copy the values in when they compile.
	/// After changing a value, rebuild every assembly that uses it.
	/// </summary>
	public class __Node
	{
		#region Node
		/// <summary>
		/// Node table
		/// </summary>
		public const string TableNode = "Node";

		/// <summary>
		/// Create SP
		/// </summary>
		public const string SPCreateNode = "ID_NodeCreate";

		/// <summary>
		/// Read SP
		/// </summary>
		public const string SPReadNode = "ID_NodeRead";

		/// <summary>
		/// Update SP
		/// </summary>
		public const string SPUpdateNode = "ID_NodeUpdate";

		/// <summary>
		/// Delete SP
		/// </summary>
		public const string SPDeleteNode = "ID_NodeDelete";

		/// <summary>
		/// Modified SP
		/// </summary>
		public const string SPModifiedNode = "ID_NodeModified";


		/// <summary>
		/// UI_ID parameter
		/// </summary>
		public const string SPParamUIID = "@UI_ID";

		/// <summary>
		/// Node_ID parameter
		/// </summary>
		public const string SPParamNodeID = "@Node_ID";

		/// <summary>
		/// Parent_UI_ID parameter
		/// </summary>
		public const string SPParamParentUIID = "@Parent_UI_ID";

		/// <summary>
		/// Parent_Node_ID parameter
		/// </summary>
		public const string SPParamParentNodeID = "@Parent_Node_ID";

		/// <summary>
		/// Name parameter
		/// </summary>
		public const string SPParamName = "@Name";

		/// <summary>
		/// Description parameter
		/// </summary>
		public const string SPParamDescription = "@Description";

		/// <summary>
		/// Expanded parameter
		/// </summary>
		public const string SPParamExpanded = "@Expanded";

		/// <summary>
		/// System generated parameter
		/// </summary>
		public const string SPParamIsSystemGenerated = "@IsSystemGenerated";

		/// <summary>
		/// Time stamp parameter
		/// </summary>
		public const string SPParamModTimeStamp = "@Modified_TimeStamp";

		/// <summary>
		/// Sub type id Parameter
		/// </summary>
		public const string SPParamSubTypeID = "@SubType_ID";

		/// <summary>
		/// User name parameter
		/// </summary>
		public const string SPUserName = "User_Name";

		/// <summary>
		/// Node ID
		/// </summary>
		public const string ColumnNodeID = "Node_ID";

		/// <summary>
		/// UI ID
		/// </summary>
		public const string ColumnUIID = "UI_ID";

		/// <summary>
		/// NameSpace ID
		/// </summary>
		public const string ColumnNameSpaceID = "NameSpace_ID";

		/// <summary>
		/// Parent UI ID
		/// </summary>
		public const string ColumnParentUIID = "Parent_UI_ID";

		/// <summary>
		/// Parent node ID
		/// </summary>
		public const string ColumnParentNodeID = "Parent_Node_ID";

		/// <summary>
		/// Parent namespace id
		/// </summary>
		public const string ColumnParentNamespaceId = "Parent_NameSpace_ID";

		/// <summary>
		/// Node name
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Node description
		/// </summary>
		public const string ColumnDescription = "Description";

		/// <summary>
		/// CreatedTimeStamp
		/// </summary>
		public const string ColumnCreatedTimeStamp = "CreatedTimeStamp";

		/// <summary>
		/// Modified time stamp
		/// </summary>
		public const string ColumnModifiedTimeStamp = "Modified_TimeStamp";

		/// <summary>
		/// Expanded
		/// </summary>
		public const string ColumnExpanded = "Expanded";

		/// <summary>
		/// SystemGenerated
		/// </summary>
		public const string ColumnSystemGenerated = "IsSystemGenerated";

		/// <summary>
		/// SubType
		/// </summary>
		public const string ColumnSubTypeID = "SubType_ID";

		/// <summary>
		/// Icon ID
		/// </summary>
		public const string ColumnIconID = "Icon_ID";

		/// <summary>
		/// Type name
		/// </summary>
		public const string ColumnTypeName = "TypeName";

		/// <summary>
		/// Child name
		/// </summary>
		public const string ColumnChildName = "ChildName";
		#endregion
	}
}
