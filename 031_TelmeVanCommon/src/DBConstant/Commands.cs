/*
 * Collects the literal names the program uses to reach its database: table names, stored procedure
 * names, parameter names that begin with @, and result column names, grouped into one class per
 * table or procedure. Every member is a public const string, so its value is fixed at compile time
 * and copied into each assembly that uses it. Changing a value therefore means rebuilding those
 * callers, and renaming a database object means changing the matching constant here. Many column
 * constants also carry a DescriptionAttribute whose text is a separate key, not the column name,
 * and that key can be read back through reflection.
 */
using System.ComponentModel;

namespace TelmeVan.Common.DBConstant;

public class __Automobiles
{
    public const string TableAutomobiles = "Automobiles";

    /// <summary>
    /// The attribute text and the constant value differ. SQL code gets "Auto_Name" from ColumnName,
    /// while reading the DescriptionAttribute on the same field returns the key "AutomobilesName".
    /// </summary>
    [Description("AutomobilesName")]
    public const string ColumnName = "Auto_Name";
}
public class __BadgeType
{
    public const string TableBadgeType = "BadgeType";
    /// <summary>
    /// __Cardholder_Card declares its own SPParamBadgeTypeID and ColumnBadgeTypeID with these same
    /// values. Each class holds a separate copy, so a rename in the database has to be made in both
    /// classes.
    /// </summary>
    public const string SPParamBadgeTypeID = "@BadgeType_ID";
    public const string SPParamDescription = "@Description";
    /// <summary>
    /// This column has no DescriptionAttribute, so a GetCustomAttribute&lt;DescriptionAttribute&gt;
    /// lookup on this field returns null rather than a key.
    /// </summary>
    public const string ColumnBadgeTypeID = "BadgeType_ID";
    [Description("BadgeTypeDescription")]
    public const string ColumnDescription = "Description";
}
public class __Cardholder_Card
{
    public const string TableCardholderCard = "Cardholder_Card";
    public const string SPLookupCardHolderCardBadgeType = "ID_CardBadgeTypeLookup";
    public const string SPParamCardNumber = "@Card_Number";
    public const string SPParamCardHolderID = "@CardHolder_ID";
    public const string SPParamBadgeTypeID = "@BadgeType_ID";
    public const string SPParamExtraField1 = "@ExtraField1";
    public const string SPParamExtraField2 = "@ExtraField2";
    public const string SPParamExtraField3 = "@ExtraField3";
    public const string SPParamIssueDate = "@IssueDate";
    public const string SPParamDeactivationDate = "@DeactivationDate";
    public const string SPParamActive = "@Active";
    [Description("CardholderCardCardNumber")]
    public const string ColumnCardNumber = "Card_Number";
    public const string ColumnCardHolderID = "CardHolder_ID";
    public const string ColumnBadgeTypeID = "BadgeType_ID";
    [Description("CardholderCardExtraField1")]
    public const string ColumnExtraField1 = "ExtraField1";
    [Description("CardholderCardExtraField2")]
    public const string ColumnExtraField2 = "ExtraField2";
    [Description("CardholderCardExtraField3")]
    public const string ColumnExtraField3 = "ExtraField3";
    [Description("CardholderCardIssueDate")]
    public const string ColumnIssueDate = "IssueDate";
    [Description("CardholderCardDeactivationDate")]
    public const string ColumnDeactivationDate = "DeactivationDate";
    /// <summary>
    /// ColumnIsPrimary has no matching SPParam constant above, so the parameter set and the column
    /// set are not one-to-one.
    /// </summary>
    [Description("CardholderCardIsPrimary")]
    public const string ColumnIsPrimary = "IsPrimary";
}
public class __CardholderExt
{
    public const string TableCardholderExt = "CardholderExt";
    public const string ColumnCardholderExtId = "CardholderExt_ID";
    /// <summary>
    /// The value "CardHolder_id" differs only in letter case from __Cardholders.ColumnCardHolderID
    /// ("CardHolder_ID"). Use this constant for this table's column. None of this class's columns
    /// carry a DescriptionAttribute.
    /// </summary>
    public const string ColumnCardholderId = "CardHolder_id";
    /// <summary>
    /// These three columns all start with "DES_", the same text held by __Cardholders.ColumnDES.
    /// </summary>
    public const string ColumnDesDept = "DES_Dept";
    public const string ColumnDesState = "DES_State";
    public const string ColumnDesProvince = "DES_Province";
    public const string ColumnMigrationId = "MigrationID";
}
public class __CardholderKeys
{
    public const string TableCardholderKeys = "CardholderKeys";
}
public class __Cardholders
{
    /// <summary>
    /// DatabaseCardholders and TableCardholders hold the same text, "Cardholders". They are
    /// separate constants, so editing one does not change the other.
    /// </summary>
    public const string DatabaseCardholders = "Cardholders";
    public const string TableCardholders = "Cardholders";
    public const string SPDeleteCardholder = "ID_DeleteCardholder";
    public const string SPParamCardHolderID = "@CardHolder_ID";
    /// <summary>
    /// This value differs from SPParamCardHolderID only in letter case. Pick the spelling that the
    /// procedure being called declares.
    /// </summary>
    public const string SPParamCardHolderIDLowercase = "@cardholder_id";
    public const string ColumnCardHolderID = "CardHolder_ID";
    /// <summary>
    /// Each DescriptionAttribute in this class is "Cardholders" followed by the member name without
    /// "Column", while the constant holds the bare column name. For example, ColumnFirstName gives
    /// "FirstName" and carries the key "CardholdersFirstName".
    /// </summary>
    [Description("CardholdersFirstName")]
    public const string ColumnFirstName = "FirstName";
    [Description("CardholdersMI")]
    public const string ColumnMI = "MI";
    [Description("CardholdersLastName")]
    public const string ColumnLastName = "LastName";
    [Description("CardholdersEmployeeNumber")]
    public const string ColumnEmployeeNumber = "EmployeeNumber";
    [Description("CardholdersJobTitle")]
    public const string ColumnJobTitle = "JobTitle";
    [Description("CardholdersAddress")]
    public const string ColumnAddress = "Address";
    [Description("CardholdersCity")]
    public const string ColumnCity = "City";
    [Description("CardholdersProvince")]
    public const string ColumnProvince = "Province";
    [Description("CardholdersPostalCode")]
    public const string ColumnPostalCode = "PostalCode";
    [Description("CardholdersCountry")]
    public const string ColumnCountry = "Country";
    [Description("CardholdersCompany")]
    public const string ColumnCompany = "Company";
    [Description("CardholdersOffice")]
    public const string ColumnOffice = "Office";
    [Description("CardholdersAssistant")]
    public const string ColumnAssistant = "Assistant";
    [Description("CardholdersHomePhone")]
    public const string ColumnHomePhone = "HomePhone";
    [Description("CardholdersFax")]
    public const string ColumnFax = "Fax";
    [Description("CardholdersWorkPhone")]
    public const string ColumnWorkPhone = "WorkPhone";
    [Description("CardholdersEmailAddress")]
    public const string ColumnEmailAddress = "EmailAddress";
    [Description("CardholdersPager")]
    public const string ColumnPager = "Pager";
    [Description("CardholdersMobilePhone")]
    public const string ColumnMobilePhone = "MobilePhone";
    [Description("CardholdersDateOfBirth")]
    public const string ColumnDateOfBirth = "DateOfBirth";
    [Description("CardholdersSex")]
    public const string ColumnSex = "Sex";
    [Description("CardholdersHeight")]
    public const string ColumnHeight = "Height";
    [Description("CardholdersWeight")]
    public const string ColumnWeight = "Weight";
    [Description("CardholdersHairColor")]
    public const string ColumnHairColor = "HairColor";
    [Description("CardholdersEyeColor")]
    public const string ColumnEyeColor = "EyeColor";
    [Description("CardholdersLastEditDate")]
    public const string ColumnLastEditDate = "LastEditDate";
    [Description("CardholdersStartDate")]
    public const string ColumnStartDate = "StartDate";
    [Description("CardholdersEndDate")]
    public const string ColumnEndDate = "EndDate";
    [Description("CardholdersPhoto")]
    public const string ColumnPhoto = "Photo";
    [Description("CardholdersPhotoShare")]
    public const string ColumnPhotoShare = "PhotoShare";
    [Description("CardholdersPhotoDate")]
    public const string ColumnPhotoDate = "PhotoDate";
    [Description("CardholdersSignature")]
    public const string ColumnSignature = "Signature";
    [Description("CardholdersSignatureShare")]
    public const string ColumnSignatureShare = "SignatureShare";
    [Description("CardholdersSignatureDate")]
    public const string ColumnSignatureDate = "SignatureDate";
    [Description("CardholdersSSN")]
    public const string ColumnSSN = "SSN";
    [Description("CardholdersCredentials")]
    public const string ColumnCredentials = "Credentials";
    [Description("CardholdersPreferredName")]
    public const string ColumnPreferredName = "PreferredName";
    [Description("CardholdersNotes")]
    public const string ColumnNotes = "Notes";
    [Description("CardholdersLostBadgeCount")]
    public const string ColumnLostBadgeCount = "LostBadgeCount";
    [Description("CardholdersHomeRoomNo")]
    public const string ColumnHomeRoomNo = "HomeRoomNo";
    [Description("CardholdersSchoolBusNo")]
    public const string ColumnSchoolBusNo = "SchoolBusNo";
    [Description("CardholdersSchoolIDNo")]
    public const string ColumnSchoolIDNo = "SchoolIDNo";
    [Description("CardholdersGrade")]
    public const string ColumnGrade = "Grade";
    [Description("CardholdersEmergencyContact")]
    public const string ColumnEmergencyContact = "EmergencyContact";
    [Description("CardholdersContactPhoneNo")]
    public const string ColumnContactPhoneNo = "ContactPhoneNo";
    [Description("CardholdersCardPrintDate")]
    public const string ColumnCardPrintDate = "CardPrintDate";
    /// <summary>
    /// ColumnActive, ColumnDES and ColumnMigrationID carry no DescriptionAttribute.
    /// </summary>
    public const string ColumnActive = "Active";
    /// <summary>
    /// This value is not a whole column name. It is the shared start of the __CardholderExt
    /// columns: "DES_" + "Dept" gives "DES_Dept", which equals __CardholderExt.ColumnDesDept.
    /// </summary>
    public const string ColumnDES = "DES_";
    /// <summary>
    /// This value is identical to __CardholderExt.ColumnMigrationId, even though the two member
    /// names are cased differently (ID and Id).
    /// </summary>
    public const string ColumnMigrationID = "MigrationID";
}
/// <summary>
/// __Departments, __Provinces and __States use the same member names, ColumnName and
/// ColumnDescription, with table-specific values such as "Dept_Name", "Province_Name" and
/// "State_Name". The class qualifier alone decides which column a caller gets.
/// </summary>
public class __Departments
{
    public const string TableDepartments = "Departments";
    [Description("DepartmentsName")]
    public const string ColumnName = "Dept_Name";
    [Description("DepartmentsDescription")]
    public const string ColumnDescription = "Dept_Desc";
}
public class __Provinces
{
    public const string TableProvinces = "Provinces";
    [Description("ProvincesName")]
    public const string ColumnName = "Province_Name";
    [Description("ProvincesDescription")]
    public const string ColumnDescription = "Province_Desc";
}
public class __States
{
    public const string TableStates = "States";
    [Description("StatesName")]
    public const string ColumnName = "State_Name";
    [Description("StatesDescription")]
    public const string ColumnDescription = "State_Desc";
}
public class __Views
{
    /// <summary>
    /// This is the only member of __Views. Its value spells CardHolders with a capital H, unlike
    /// the "Cardholders" table constant.
    /// </summary>
    public const string UpdCardholdersDetail = "updCardHolders_Detail";
}
