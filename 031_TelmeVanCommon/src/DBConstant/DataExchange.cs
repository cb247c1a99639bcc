/*
 * Holds SQL text and stored procedure names for moving cardholder data between the Cardholders
 * database and the PremiSys database. Each insert adds rows only for cardholder IDs that the
 * target table lacks, so running it again adds nothing new. Several strings begin with a USE
 * statement, which changes the current database of the connection that runs them.
 */
using System;
using System.Linq;

namespace TelmeVan.Common.DBConstant
{
    public class DataExchange
    {
        public const string UseCardholders = "USE Cardholders"; 
        public const string SpIdPurgeInactiveCardholders = "ID_PurgeInactiveCardholders";
        public const string SpIdIDentipassPhotoMigration = "ID_IDentipassPhotoMigration";
        /// <summary>
        /// The NOT IN subquery limits the insert to Cardholder_ID values missing from
        /// CardholderKeys, so a second run inserts zero rows.
        /// </summary>
        public const string InsertMissingKeysInCardholderKeys = "INSERT INTO CardholderKeys (Cardholder_ID) SELECT Cardholders.Cardholder_ID FROM Cardholders where Cardholders.Cardholder_ID not in (Select CardholderKeys.Cardholder_ID from CardholderKeys)";
        public const string InsertMissingKeysInCardholderExt = @"INSERT INTO CardholderExt (Cardholder_ID, MigrationID) SELECT Cardholder_ID, MigrationID from Cardholders where Cardholder_ID not in(Select Cardholder_ID from CardholderExt)";
        /// <summary>
        /// Cardholders with no card row get a placeholder with Card_Number -1;
        /// DeleteInvalidCardNumbers deletes rows below 1, so running it afterwards removes these
        /// placeholders again.
        /// </summary>
        public const string InsertMissingCardEntriesInCardholderCard = @"INSERT INTO Cardholder_Card (Cardholder_ID, MigrationID,Card_Number) SELECT Cardholder_ID, MigrationID,-1 from Cardholders where Cardholder_ID not in(Select Cardholder_ID from Cardholder_Card)";
        /// <summary>
        /// Flags pack the card state: active is bit 1 and anti-passback times 2 adds bit 2. The
        /// NULL branch, read with SQL precedence, ends as active | 4, because the NULL
        /// anti-passback term is left out. Example: active 1, anti-passback 1 gives 1 + 2 = 3.
        /// </summary>
        public const string InsertMissingCardEntriesInPremiSysCard = "Use PremiSys INSERT INTO Card (CardHolder_ID,Card_Number,Activation_Time,Deactivation_Time,PinNumber,Flags)SELECT CardHolder_ID,Card_Number,CASE ISDATE(DES_Activation)WHEN 1 Then CAST(DES_Activation AS DateTime) ELSE NULL END,CASE ISDATE(DES_Deactivation)WHEN 1 Then CAST(DES_Deactivation AS DateTime) ELSE NULL END,CASE WHEN (DES_PinNum > 0) Then DES_PinNum ELSE NULL END,CASE WHEN (DES_AntiPass IS NULL ) Then CAST(DES_CardActive as int)*1 | 4 ELSE CAST(DES_CardActive as int)*1 + cast(DES_AntiPass as int) * 2 END FROM Cardholders.dbo.Cardholder_Card WHERE CardHolder_ID NOT IN (Select Cardholder_ID FROM Card)";
        /// <summary>
        /// Runs two statements. The first copies dates, PIN and flags onto Card rows that share a
        /// card number with a staged row whose DES_CardActive is not NULL. The second sets
        /// DES_CardActive to NULL on every staged row, so the next run skips them. Unlike the
        /// insert, an anti-passback value below 1 also takes the | 4 branch, and a PIN of 0 or less
        /// becomes NULL.
        /// </summary>
        public const string UpdateActivationDatesForCards = "USE PREMISYS;UPDATE CARD SET Activation_Time = CASE ISDATE(DES_Activation)WHEN 1 Then CAST(DES_Activation AS DateTime) ELSE NULL END,Deactivation_Time = CASE ISDATE(DES_Deactivation)WHEN 1 Then CAST(DES_Deactivation AS DateTime) ELSE NULL END,PinNumber = CASE WHEN (DES_PinNum > 0) Then DES_PinNum ELSE NULL END,Flags = CASE WHEN (DES_AntiPass IS Null ) OR (DES_AntiPass < 1 ) Then CAST(DES_CardActive as int)*1 | 4 ELSE CAST(DES_CardActive as int)*1 + cast(DES_AntiPass as int) * 2 END FROM Card C JOIN Cardholders.dbo.Cardholder_Card CC ON C.Card_Number = CC.Card_Number WHERE CC.DES_CardActive IS NOT NULL;UPDATE Cardholders.dbo.Cardholder_Card SET DES_CardActive = NULL";
        /// <summary>
        /// Raises activation times earlier than the fixed cutoff to that cutoff; NULL times fail
        /// the comparison and stay NULL.
        /// </summary>
        public const string UpdateActivationDates = "Use PremiSys Update Card Set Activation_Time = '05/31/2007 12:00:00 am' WHERE Activation_Time < '05/31/2007 12:00:00 am'";
        /// <summary>
        /// Applies the same clamp to deactivation times.
        /// </summary>
        public const string UpdateDeactivationDates = "Use PremiSys Update Card Set Deactivation_Time = '05/31/2007 12:00:00 am' WHERE Deactivation_Time < '05/31/2007 12:00:00 am'";
        public const string DeleteInvalidCardNumbers = "delete from Cardholder_Card WHERE Card_Number < 1" ;
        /// <summary>
        /// Same rule as DeleteInvalidCardNumbers, applied to the PremiSys Card table through a
        /// three-part name, so it works without a USE statement.
        /// </summary>
        public const string DeleteInvalidPremiSysCardNumbers = "delete from premisys.dbo.card where card_number < 1";
    }
}
