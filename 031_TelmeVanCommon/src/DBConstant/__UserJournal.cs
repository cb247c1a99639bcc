/*
 * Groups the stored procedure and column names for three user journal views in the nested classes
 * Node, Cardholders and Card. Each nested class holds a Read procedure, a Clean procedure and the
 * column names of its read result, and none declares parameter names. All three share the column
 * texts User_Name, Action_Type and Modified_TimeStamp. Because the constants are nested, callers
 * reach them through the outer class, for example __UserJournal.Card.ColumnCardFlags.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __UserJournal
   {
      /// <summary>
      /// Column names cover Name and Description plus the three shared journal columns, and here
      /// the constant for Modified_TimeStamp is shortened to ColumnNodeModified.
      /// </summary>
      public class Node
      {
         #region Stored Procedure Constants
         /// <summary>
         /// Read and Clean form one pair for this view, and the same Read and Clean naming repeats
         /// in Cardholders and Card.
         /// </summary>
         public const string SPUserJournalNodeRead = "ID_UserJournalNodeRead";
         public const string SPUserJournalNodeClean = "ID_UserJournalNodeClean";
         #endregion
         #region Column Constants
         public const string ColumnNodeName = "Name";
         public const string ColumnNodeDescription = "Description";
         public const string ColumnNodeModified = "Modified_TimeStamp";
         public const string ColumnNodeUserName = "User_Name";
         public const string ColumnNodeActionType = "Action_Type";
         #endregion
      }
      
      /// <summary>
      /// Declares fifty-two column names, one per cardholder field, including the three shared
      /// journal columns.
      /// </summary>
      public class Cardholders
      {
         #region Stored Procedure Constants
         public const string SPUserJournalCardholdersRead = "ID_UserJournalCardholdersRead";
         public const string SPUserJournalCardholdersClean = "ID_UserJournalCardholdersClean";
         #endregion
         #region Column Constants
         public const string ColumnCardholdersFirstName = "FirstName";
         public const string ColumnCardholdersMI = "MI";
         public const string ColumnCardholdersLastName = "LastName";
         public const string ColumnCardholdersEmployeeNumber = "EmployeeNumber";
         public const string ColumnCardholdersJobTitle = "JobTitle";
         /// <summary>
         /// Address, City, Province and PostalCode are separate columns, and State, declared near
         /// the end of the list, is a column apart from Province.
         /// </summary>
         public const string ColumnCardholdersAddress = "Address";
         public const string ColumnCardholdersCity = "City";
         public const string ColumnCardholdersProvince = "Province";
         public const string ColumnCardholdersPostalCode = "PostalCode";
         public const string ColumnCardholdersCountry = "Country";
         public const string ColumnCardholdersCompany = "Company";
         public const string ColumnCardholdersOffice = "Office";
         public const string ColumnCardholdersAssistant = "Assistant";
         public const string ColumnCardholdersHomePhone = "HomePhone";
         public const string ColumnCardholdersFax = "Fax";
         public const string ColumnCardholdersWorkPhone = "WorkPhone";
         public const string ColumnCardholdersEmailAddress = "EmailAddress";
         public const string ColumnCardholdersPager = "Pager";
         public const string ColumnCardholdersMobilePhone = "MobilePhone";
         public const string ColumnCardholdersDateOfBirth = "DateOfBirth";
         public const string ColumnCardholdersSex = "Sex";
         public const string ColumnCardholdersHeight = "Height";
         public const string ColumnCardholdersWeight = "Weight";
         public const string ColumnCardholdersHairColor = "HairColor";
         public const string ColumnCardholdersEyeColor = "EyeColor";
         public const string ColumnCardholdersLastEditDate = "LastEditDate";
         public const string ColumnCardholdersStartDate = "StartDate";
         public const string ColumnCardholdersEndDate = "EndDate";
         /// <summary>
         /// Photo and Signature each come with a Share column and a Date column, named by appending
         /// Share or Date to the field name.
         /// </summary>
         public const string ColumnCardholdersPhoto = "Photo";
         public const string ColumnCardholdersPhotoShare = "PhotoShare";
         public const string ColumnCardholdersPhotoDate = "PhotoDate";
         public const string ColumnCardholdersSignature = "Signature";
         public const string ColumnCardholdersSignatureShare = "SignatureShare";
         public const string ColumnCardholdersSignatureDate = "SignatureDate";
         public const string ColumnCardholdersSSN = "SSN";
         public const string ColumnCardholdersCredentials = "Credentials";
         public const string ColumnCardholdersPreferredName = "PreferredName";
         public const string ColumnCardholdersNotes = "Notes";
         public const string ColumnCardholdersLostBadgeCount = "LostBadgeCount";
         public const string ColumnCardholdersHomeRoomNo = "HomeRoomNo";
         public const string ColumnCardholdersSchoolBusNo = "SchoolBusNo";
         public const string ColumnCardholdersSchoolIDNo = "SchoolIDNo";
         public const string ColumnCardholdersGrade = "Grade";
         public const string ColumnCardholdersEmergencyContact = "EmergencyContact";
         public const string ColumnCardholdersContactPhoneNo = "ContactPhoneNo";
         public const string ColumnCardholdersCardPrintDate = "CardPrintDate";
         public const string ColumnCardholdersActive = "Active";
         /// <summary>
         /// These three constant names keep underscores taken from the column text, unlike the
         /// other names in this class, and their texts match those in Node and Card.
         /// </summary>
         public const string ColumnCardholdersUser_Name = "User_Name"; 
         public const string ColumnCardholdersAction_Type = "Action_Type";
         public const string ColumnCardholdersModified_TimeStamp = "Modified_TimeStamp";                     
         /// <summary>
         /// The declaration order of these constants has no effect on their use, since each is
         /// referenced by name.
         /// </summary>
         public const string ColumnCardholdersDepartment = "Department";
         public const string ColumnCardholdersState = "State";
         #endregion
      }
      
      /// <summary>
      /// Declares column names for card number, cardholder name, issue code, PIN, activation and
      /// deactivation times, vacation and temporary upgrade dates and day counts, flags and use
      /// count, plus the three shared journal columns.
      /// </summary>
      public class Card
      {
         #region Stored Procedure Constants
         public const string SPUserJournalCardRead = "ID_UserJournalCardRead";
         public const string SPUserJournalCardClean = "ID_UserJournalCardClean";
         #endregion
         #region Column Constants
         /// <summary>
         /// Card_Number and Use_Count keep their underscores, the same texts used elsewhere in
         /// these constant classes, for example Use_Count in the UseLimit class.
         /// </summary>
         public const string ColumnCardCardNumber = "Card_Number";
         public const string ColumnCardCardholderName = "CardholderName";
         public const string ColumnCardIssueCode = "Issue_Code";
         public const string ColumnCardPinNumber = "PinNumber";
         public const string ColumnCardActivationTime = "Activation_Time";
         public const string ColumnCardDeactivationTime = "Deactivation_Time";
         public const string ColumnCardVacationDate = "Vacation_Date";
         public const string ColumnCardVacationDays = "Vacation_Days";
         public const string ColumnCardTemporaryUpgradeDate = "TemporaryUpgrade_Date";
         public const string ColumnCardTemporaryUpgradeDays = "TemporaryUpgrade_Days";
         public const string ColumnCardFlags = "Flags";
         public const string ColumnCardUseCount = "Use_Count";
         public const string ColumnCardUserName = "User_Name"; 
         public const string ColumnCardActionType = "Action_Type";
         public const string ColumnCardModifiedTimeStamp = "Modified_TimeStamp";
         /// <summary>
         /// The eight CustomColumn names use a different prefix from the Column constants above,
         /// which sets them apart when searching; this class gives no rule for how their values are
         /// filled.
         /// </summary>
         public const string CustomColumnActiveCard = "ActiveCard";
         public const string CustomColumnFreeAntipassback = "FreeAntipassback";
         public const string CustomColumnAntipassbackExempt = "AntipassbackExempt";
         public const string CustomColumnHandicapped = "Handicapped";
         public const string CustomColumnExemptCard = "ExemptCard";
         public const string CustomColumnNoAntipassback = "NoAntipassback";
         public const string CustomColumnDoNotUseCounts = "DoNotUseCounts";
         public const string CustomColumnDoNotUseCurrentCounts = "DoNotUseCurrentCounts";
         #endregion
      }
   }
}
