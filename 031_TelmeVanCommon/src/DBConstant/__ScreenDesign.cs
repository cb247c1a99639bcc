namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Partial class doc goes here
	/// </summary>
	public class __ScreenDesign
	{
		/// <summary>
		/// Description for ScreenDesign
		/// </summary>
		public const string TableScreenDesign = "Layouts";

		/// <summary>
		/// Description for SPReadScreenDesignByID
		/// </summary>
		public const string SPReadScreenDesignByID = "ID_GetLayoutByID";

		/// <summary>
		/// Read screen design by userId
		/// </summary>
		public const string SPReadScreenDesignByUserID = "ID_GetUserLayoutsByID";

		/// <summary>
		/// Description for ID_ScreenDesignGetByName
		/// </summary>
		public const string SPReadScreenDesignByName = "ID_GetLayoutByName";

		/// <summary>
		/// Description for SP_ScreenDesignSave
		/// </summary>
		public const string SPSaveScreenDesign = "ID_SaveLayout";

		/// <summary>
		/// Description for SPReadScreenDesignAll
		/// </summary>
		public const string SPReadScreenDesignAll = "ID_GetAllLayouts";

		/// <summary>
		/// Description fro ID_ScreenDesignDelete
		/// </summary>
		public const string SPDeleteScreenDesign = "ID_LayoutsDelete";

		/// <summary>
		/// ID_ScreenDesignExistsByName
		/// </summary>
		public const string SPExistsScreenDesignByName = "ID_ScreenDesignExists";

		/// <summary>
		/// Description for SPParamScreenDesignID
		/// </summary>
		public const string SPParamScreenDesignID = "@layout_id";

		/// <summary>
		/// UserId
		/// </summary>
		public const string SPParamUserID = "@userid";

		/// <summary>
		/// Description for SPParamName
		/// </summary>
		public const string SPParamName = "@Name";

		/// <summary>
		/// Description for SPParamBadgeLogicID
		/// </summary>
		public const string SPParamBadgeLogicID = "@BadgeLogic_ID";

		/// <summary>
		/// Description for SPParamLayout
		/// </summary>
		public const string SPParamLayout = "@Layout";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnScreenDesignID = "layout_id";

		/// <summary>
		/// Description for ColumnName
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Description for ColumnBadgeLogicId
		/// </summary>
		public const string ColumnBadgeLogicId = "BadgeLogicID";

		/// <summary>
		/// Description for ColumnLayout
		/// </summary>
		public const string ColumnLayout = "Layout";
	}
}
