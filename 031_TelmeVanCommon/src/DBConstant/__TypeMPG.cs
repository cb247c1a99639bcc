/*
 * Collects the database names for MPG transactions: the table, the create and read stored
 * procedures, the parameters for the create call and the columns for the read result. Beyond the
 * nine header parameters, the record holds a mask count, an active count and ten numbered MP and
 * Type slots. Each of these extra parameters has a column twin with the same text minus the @
 * prefix, while the header parameters have no column constants here.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeMPG
   {
      #region Table Constants
      public const string TableTypeMPG = "TypeMPG";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransMPG = "ID_TransMPGCreate";
      public const string SPReadTransMPG = "ID_TransMPGRead";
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
      /// <summary>
      /// These two counts are separate parameters from the numbered slots, and nothing in this
      /// class links their values to how many slots are used.
      /// </summary>
      public const string SPParamMaskCount = "@Mask_Count";
      public const string SPParamNumActiveMonitorPoints = "@NumActiveMonitorPoints";
      /// <summary>
      /// MP1 to MP10 are fixed names, so the create call has a named parameter for at most ten MP
      /// values; an eleventh slot would need both a parameter and a column constant added.
      /// </summary>
      public const string SPParamMP1 = "@MP1";
      public const string SPParamMP2 = "@MP2";
      public const string SPParamMP3 = "@MP3";
      public const string SPParamMP4 = "@MP4";
      public const string SPParamMP5 = "@MP5";
      public const string SPParamMP6 = "@MP6";
      public const string SPParamMP7 = "@MP7";
      public const string SPParamMP8 = "@MP8";
      public const string SPParamMP9 = "@MP9";
      public const string SPParamMP10 = "@MP10";
      /// <summary>
      /// Type1 to Type10 share the numbering 1 to 10 with the MP names, giving ten numbered pairs
      /// in all.
      /// </summary>
      public const string SPParamType1 = "@Type1";
      public const string SPParamType2 = "@Type2";
      public const string SPParamType3 = "@Type3";
      public const string SPParamType4 = "@Type4";
      public const string SPParamType5 = "@Type5";
      public const string SPParamType6 = "@Type6";
      public const string SPParamType7 = "@Type7";
      public const string SPParamType8 = "@Type8";
      public const string SPParamType9 = "@Type9";
      public const string SPParamType10 = "@Type10";
      #endregion
      #region Column Constants
      public const string ColumnMaskCount = "Mask_Count";
      public const string ColumnNumActiveMonitorPoints = "NumActiveMonitorPoints";
      public const string ColumnMP1 = "MP1";
      public const string ColumnMP2 = "MP2";
      public const string ColumnMP3 = "MP3";
      public const string ColumnMP4 = "MP4";
      public const string ColumnMP5 = "MP5";
      public const string ColumnMP6 = "MP6";
      public const string ColumnMP7 = "MP7";
      public const string ColumnMP8 = "MP8";
      public const string ColumnMP9 = "MP9";
      public const string ColumnMP10 = "MP10";
      public const string ColumnType1 = "Type1";
      public const string ColumnType2 = "Type2";
      public const string ColumnType3 = "Type3";
      public const string ColumnType4 = "Type4";
      public const string ColumnType5 = "Type5";
      public const string ColumnType6 = "Type6";
      public const string ColumnType7 = "Type7";
      public const string ColumnType8 = "Type8";
      public const string ColumnType9 = "Type9";
      public const string ColumnType10 = "Type10";
      #endregion
   }
}
