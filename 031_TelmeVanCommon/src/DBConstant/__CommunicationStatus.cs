/*
 * Names the CommunicationStatus table, its read procedure, the @Comm_Sts parameter and the result
 * columns Comm_Sts and Description, all as compile-time string constants.
 */
using System.ComponentModel;
/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __CommunicationStatus
    {
        #region Retrieve Data
        public const string TableCommunicationStatus = "CommunicationStatus";
        public const string SPReadCommunicationStatus = "ID_CommunicationStatusRead";
        #region Parameter
        public const string SPParamCommSts = "@Comm_Sts";
        #endregion
        #region Column Names
        public const string ColumnCommSts = "Comm_Sts";
        public const string ColumnDescription = "Description";


        #endregion
        #endregion
    }
}
