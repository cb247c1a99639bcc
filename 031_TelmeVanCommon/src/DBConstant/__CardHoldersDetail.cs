/*
 * Names the updCardHolders_Detail table, its expressions table and the columns used with them, so
 * code that reads or writes cardholder detail rows refers to these constants and not to literal
 * strings. A change to a value here has to match the database schema, because the constants are
 * compiled into each caller.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __CardHoldersDetail
    {
        public const string TableCardHoldersDetail = "updCardHolders_Detail";
        /// <summary>
        /// The two table names differ only by the _Expressions suffix.
        /// </summary>
        public const string TableCardHoldersDetailExp = "updCardHolders_Detail_Expressions";
        /// <summary>
        /// Has no underscore, unlike ColumnCardHolderID below. The two strings name different
        /// columns, so swapping them addresses the wrong one.
        /// </summary>
        public const string ColumnJornalCardHolderID = "CardHolderID";       
        /// <summary>
        /// Same spelling as the Cardholder_ID column used in the DataExchange statements, apart
        /// from letter case.
        /// </summary>
        public const string ColumnCardHolderID = "CardHolder_ID";
        public const string ColumnFirstName = "FirstName";
        public const string ColumnMI = "MI";
        public const string ColumnLastName = "LastName";
        public const string ColumnEmployeeNumber = "EmployeeNumber";
        public const string ColumnJobTitle = "JobTitle";
        public const string ColumnAddress = "Address";
        public const string ColumnCity = "City";
        public const string ColumnProvince = "Province";
        public const string ColumnPostalCode = "PostalCode";
        public const string ColumnCountry = "Country";
        public const string ColumnCompany = "Company";
        public const string ColumnOffice = "Office";
        public const string ColumnAssistant = "Assistant";
        public const string ColumnHomePhone = "HomePhone";
        public const string ColumnFax = "Fax";
        public const string ColumnWorkPhone = "WorkPhone";
        public const string ColumnEmailAddress = "EmailAddress";
        public const string ColumnPager = "Pager";
        public const string ColumnMobilePhone = "MobilePhone";
        public const string ColumnDateOfBirth = "DateOfBirth";
        public const string ColumnSex = "Sex";
        public const string ColumnHeight = "Height";
        public const string ColumnWeight = "Weight";
        public const string ColumnHairColor = "HairColor";
        public const string ColumnEyeColor = "EyeColor";
        public const string ColumnLastEditDate = "LastEditDate";
        public const string ColumnStartDate = "StartDate";
        public const string ColumnEndDate = "EndDate";
        public const string ColumnPhoto = "Photo";
        /// <summary>
        /// Each file column, Photo and Signature, has a separate Share column beside it. Writes
        /// that touch one of a pair may need to handle both names.
        /// </summary>
        public const string ColumnPhotoShare = "PhotoShare";
        public const string ColumnSignature = "Signature";
        public const string ColumnSignatureShare = "SignatureShare";
        public const string ColumnSSN = "SSN";
        public const string ColumnCredentials = "Credentials";
        public const string ColumnPreferredName = "PreferredName";
        public const string ColumnNotes = "Notes";
        public const string ColumnLostBadgeCount = "LostBadgeCount";
        public const string ColumnHomeRoomNo = "HomeRoomNo";
        public const string ColumnSchoolBusNo = "SchoolBusNo";
        public const string ColumnSchoolIDNo = "SchoolIDNo";
        public const string ColumnGrade = "Grade";
        public const string ColumnEmergencyContact = "EmergencyContact";
        public const string ColumnContactPhoneNo = "ContactPhoneNo";
        /// <summary>
        /// The constant is named for a cardholder number, but its value is Card_Number, the column
        /// the DataExchange card statements join on.
        /// </summary>
        public const string ColumnCardHolderNumber = "Card_Number";
    }
}
