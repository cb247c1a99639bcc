/*
 * Holds the names used when reading cards: the Cards object, a read procedure, a procedure that
 * looks up a cardholder ID from a card, the parameters they bind and the result columns. Many
 * strings repeat those in __Card but are separate const members, so each copy must be changed on
 * its own and its callers rebuilt. The columns include two Cardholder_-prefixed names and a
 * BadgeType group alongside the card's own fields.
 */
using System;
/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Cards
    {
        #region Retrieve Data
        /// <summary>
        /// In this class the object name is held in a member called ViewCards rather than a Table
        /// constant, and there are no create, update or delete names.
        /// </summary>
        public const string ViewCards = "Cards";

        #region Parameter
        public const string SPReadCard = "ID_CardRead";
        public const string SPLookupCardsCardholderId = "ID_CardHolderIDFromCardLookup";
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
        public const string SPParamIsPrimary = "@IsPrimary";
        public const string SPParamBadgeTypeID = "@BadgeType_ID";
        public const string SPParamExtraField1 = "@ExtraField1";
        public const string SPParamExtraField2 = "@ExtraField2";
        public const string SPParamExtraField3 = "@ExtraField3";
        public const string SPParamIssueDate = "@IssueDate";
        public const string SPParamDeactivationDate = "@DeactivationDate";
        public const string SPParamAssetGroup = "@AssetGroup";
        public const string SPParamAccessAreaID = "@AccessArea_ID";
        public const string SPParamUseCount = "@UseCount";
        public const string SPParamIncludeDeleted = "@IncludeDeleted";
        public const string SPParamCardFormatID = "@CardFormat_ID";
        public const string SPParamOriginalCardNumber = "@Original_Card_Number";
        #endregion
        #region Column Names

        #region CardHolderCard
        /// <summary>
        /// These two Cardholder_-prefixed names are separate from the plain Card_Number and
        /// CardHolder_ID below, so reading a row by one name does not return the value stored under
        /// the other.
        /// </summary>
        public const string ColumnCardHolderCardCardNumber = "Cardholder_Card_Number";
        public const string ColumnCardHolderCardCardHolderID = "Cardholder_CardHolder_ID";
        #endregion
        #region BadgeType
        public const string ColumnBadgeTypeID = "BadgeType_ID";
        /// <summary>
        /// The badge-type description is read under the plain column name Description, not a
        /// prefixed one.
        /// </summary>
        public const string ColumnBadgeTypeDescription = "Description";
        #endregion
        public const string ColumnExtraField1 = "ExtraField1";
        public const string ColumnExtraField2 = "ExtraField2";
        public const string ColumnExtraField3 = "ExtraField3";
        public const string ColumnIssueDate = "IssueDate";
        public const string ColumnDeactivationDate = "DeactivationDate";
        public const string ColumnIsPrimary = "IsPrimary";

        public const string ColumnCardCardNumber = "Card_Number";
        public const string ColumnCardCardHolderID = "CardHolder_ID";
        public const string ColumnIssueCode = "Issue_Code";
        public const string ColumnPinNumber = "PinNumber";
        public const string ColumnActivationTime = "Activation_Time";
        public const string ColumnDeactivationTime = "Deactivation_Time";
        public const string ColumnVacationDate = "Vacation_Date";
        public const string ColumnVacationDays = "Vacation_Days";
        public const string ColumnTemporaryUpgradeDate = "TemporaryUpgrade_Date";
        public const string ColumnTemporaryUpgradeDays = "TemporaryUpgrade_Days";
        public const string ColumnFlags = "Flags";
        public const string ColumnUseCount = "Use_Count";
        public const string ColumnAPBLocation = "APB_Location";

        #endregion
        #endregion
    }
}
