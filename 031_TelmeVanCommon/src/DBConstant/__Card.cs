/*
 * Holds the database names for card rows: the Card table, its create, update and delete procedure
 * names, the parameter names those calls bind, and the result column names. Every member is a
 * public const string, so each value is copied into calling code at compile time, and a change
 * here needs every assembly that uses it to be rebuilt. Parameter names are not always the column
 * name with an @ in front, so look each one up rather than build it from the other.
 */
using System;
/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Card
    {
        #region Retrieve Data
        public const string TableCard = "Card";
        /// <summary>
        /// This class has only create, update and delete procedure names. The card read procedure
        /// name is SPReadCard in __Cards. Many parameter strings below are repeated in __Cards as
        /// separate constants, so editing one copy leaves the other as it was.
        /// </summary>
        public const string SPCreateCard = "ID_CardCreate";
        public const string SPUpdateCard = "ID_CardUpdate";
        public const string SPDeleteCard = "ID_CardDelete";
        #region Parameter
        public const string SPParamCardNumber = "@Card_Number";
        public const string SPParamCardHolderID = "@CardHolder_ID";
        public const string SPParamFlags = "@Flags";
        public const string SPParamIssueCode = "@Issue_Code";
        public const string SPParamPinNumber = "@PinNumber";
        public const string SPParamActivationTime = "@Activation_Time";
        public const string SPParamDeactivationTime = "@Deactivation_Time";
        public const string SPParamVacationDate = "@Vacation_Date";
        public const string SPParamVacationDays = "@Vacation_Days";
        public const string SPParamTemporaryUpgradeDate = "@TemporaryUpgrade_Date";
        public const string SPParamTemporaryUpgradeDays = "@TemporaryUpgrade_Days";
        public const string SPParamActive = "@Active";
        public const string SPParamIsPrimary = "@IsPrimary";
        public const string SPParamBadgeTypeID = "@BadgeType_ID";
        public const string SPParamExtraField1 = "@ExtraField1";
        public const string SPParamExtraField2 = "@ExtraField2";
        public const string SPParamExtraField3 = "@ExtraField3";
        public const string SPParamIssueDate = "@IssueDate";
        public const string SPParamDeactivationDate = "@DeactivationDate";
        public const string SPParamAssetGroup = "@AssetGroup";
        public const string SPParamAPBLocation = "@APBLocation";
        public const string SPParamAccessAreaID = "@AccessArea_ID";
        public const string SPParamUseCount = "@UseCount";
        public const string SPParamIncludeDeleted = "@IncludeDeleted";
        public const string SPParamUserName = "User_Name";
        public const string SPParamNdeCardFormat = "@NdeCardFormat";
        public const string SPParamSiteCode = "@SiteCode";
        public const string SPParamNdeFunction = "@NdeFunction";
        public const string SPParamEncodedData = "@EncodedData";
        public const string SPParamCheckInExempt = "@CheckInExempt";
        public const string SPParamEngageIssueCode = "EngageIssueCode";
        #endregion
        #region Column Names
        /// <summary>
        /// SCP_ID has a column name in this class but no matching parameter.
        /// </summary>
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnCardNumber = "Card_Number";
        public const string ColumnCardHolderID = "CardHolder_ID";
        public const string ColumnFlags = "Flags";
        public const string ColumnIssueCode = "Issue_Code";
        public const string ColumnPinNumber = "PinNumber";
        public const string ColumnActivationTime = "Activation_Time";
        public const string ColumnDeactivationTime = "Deactivation_Time";
        public const string ColumnVacationDate = "Vacation_Date";
        public const string ColumnVacationDays = "Vacation_Days";
        public const string ColumnTemporaryUpgradeDate = "TemporaryUpgrade_Date";
        public const string ColumnTemporaryUpgradeDays = "TemporaryUpgrade_Days";
        public const string ColumnIsPrimary = "IsPrimary";
        public const string ColumnAPBLocation = "APB_Location";
        public const string ColumnAccessAreaID = "AccessArea_ID";
        public const string ColumnUseCount = "Use_Count";
        public const string ColumnAssetGroup = "Asset_Group";


        #endregion
        #endregion
    }
}
