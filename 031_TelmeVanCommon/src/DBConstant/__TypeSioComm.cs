/*
 * Collects the database names for SioComm transactions: the table, the create and read stored
 * procedures, the parameters for the create call and the columns for the read result. Beyond the
 * nine header parameters, the record holds Comm_Sts, a revision, Ser_Num and a model. It also
 * holds ExtendedInfoValid and the hardware, product, firmware, OEM, EncConfig and EncKeyStatus
 * fields. Each of these extra parameters has a column twin with the same text minus the @ prefix,
 * and of the header fields only Transaction_ID gets a column constant.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeSioComm
   {
      #region Table Constants
      public const string TableTypeSioComm = "TypeSioComm";
      #endregion
      #region Stored Procedure Constants
      /// <summary>
      /// These two constants carry Type in their names, SPCreateTypeSioComm and SPReadTypeSioComm,
      /// where sibling classes use Trans, though the procedure texts still follow the
      /// ID_Trans...Create and ID_Trans...Read pattern.
      /// </summary>
      public const string SPCreateTypeSioComm = "ID_TransSioCommCreate";
      public const string SPReadTypeSioComm = "ID_TransSioCommRead";
      #endregion
      #region Parameter Constants
      public const string SPParamSCPID = "@SCP_ID";
      public const string SPParamSerialNumber = "@Serial_Number";
      public const string SPParamTransTime = "@Trans_Time";
      public const string SPParamGMTTime = "@GMT_Time";
      public const string SPParamSourceTypeID = "@SourceType_ID";
      public const string SPParamSourceID = "@Source_ID";
      public const string SPParamTransactionTypeID = "@TransactionType_ID";
      public const string SPParamTranCode = "@Tran_Code";
      public const string SPParamTransactionID = "@Transaction_ID";
      public const string SPParamTypeSioCommCommStatus = "@Comm_Sts";
      public const string SPParamTypeSioCommRevision = "@Revision";
      public const string SPParamTypeSioCommSerialNumber = "@Ser_Num";
      public const string SPParamTypeSioCommModel = "@Model";
      /// <summary>
      /// ExtendedInfoValid sits ahead of the hardware, product, firmware, OEM and Enc fields that
      /// follow, but this class declares only names and sets no rule between them.
      /// </summary>
      public const string SPParamTypeSioCommExtendedInfoValid = "@ExtendedInfoValid";
      public const string SPParamTypeSioCommHardwareID = "@HardwareID";
      public const string SPParamTypeSioCommHardwareRevision = "@HardwareRevision";
      public const string SPParamTypeSioCommProductID = "@ProductID";
      public const string SPParamTypeSioCommProductVersion = "@ProductVersion";
      public const string SPParamTypeSioCommFirmwareBoot = "@FirmwareBoot";
      public const string SPParamTypeSioCommFirmwareLoader = "@FirmwareLoader";
      public const string SPParamTypeSioCommFirmwareAppCode = "@FirmwareAppCode";
      public const string SPParamTypeSioCommOemCode = "@OEMCode";
      public const string SPParamTypeSioCommEncConfig = "@EncConfig";
      public const string SPParamTypeSioCommEncKeyStatus = "@EncKeyStatus";
      #endregion
      #region Column Constants
      public const string ColumnTransactionID = "Transaction_ID";
      public const string ColumnTypeSioCommCommStatus = "Comm_Sts";
      public const string ColumnTypeSioCommRevision = "Revision";
      public const string ColumnTypeSioCommSerialNumber = "Ser_Num";
      public const string ColumnTypeSioCommModel = "Model";
      public const string ColumnTypeSioCommExtendedInfoValid = "ExtendedInfoValid";
      public const string ColumnTypeSioCommHardwareID = "HardwareID";
      public const string ColumnTypeSioCommHardwareRevision = "HardwareRevision";
      public const string ColumnTypeSioCommProductID = "ProductID";
      public const string ColumnTypeSioCommProductVersion = "ProductVersion";
      public const string ColumnTypeSioCommFirmwareBoot = "FirmwareBoot";
      public const string ColumnTypeSioCommFirmwareLoader = "FirmwareLoader";
      public const string ColumnTypeSioCommFirmwareAppCode = "FirmwareAppCode";
      public const string ColumnTypeSioCommOemCode = "OEMCode";
      public const string ColumnTypeSioCommEncConfig = "EncConfig";
      public const string ColumnTypeSioCommEncKeyStatus = "EncKeyStatus";
      #endregion
   }
}
