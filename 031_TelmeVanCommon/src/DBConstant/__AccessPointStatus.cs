namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// The table, the parameter and the status column all use the same word, AccessPointStatus;
    /// only the @ prefix tells the parameter apart. Only a read procedure is named here.
    /// </summary>
    public class __AccessPointStatus
    {
        #region AccessPointStatus

        ///<summary>
        ///AccessPointStatus table name constant.
        ///</summary>
        public const string TableAccessPointStatus = "AccessPointStatus";

        ///<summary>
        ///AccessPointStatus SPRead stored procedure name constant.
        ///</summary>
        public const string SPReadAccessPointStatus = "ID_AccessPointStatusRead";

        ///<summary>
        ///AccessPointStatus SPRead parameter Access Point Status constant.
        ///</summary>
        public const string SPParamAccessPointStatus = "@AccessPointStatus";

        ///<summary>
        ///AccessPointStatus column Access Point Status constant.
        ///</summary>
        public const string ColumnAccessPointStatus = "AccessPointStatus";

        ///<summary>
        ///AccessPointStatus column Description constant.
        ///</summary>
        public const string ColumnDescription = "Description";

        #endregion
    }
}
