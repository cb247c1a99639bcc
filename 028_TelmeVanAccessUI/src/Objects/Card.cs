/*
 * Stores an access-control card in the system database and pushes it to panel controllers. Create,
 * Read, Update and Delete move the card's fields between the object and the database through
 * stored procedures and a LINQ data context. Create and Update write the card row first, then the
 * access-group and user-level rows that are keyed by card number. Update also syncs the NDE/Engage
 * fields, ACR assignments and credential commands. SendCardBlockToPanel turns each card into one
 * create or delete command per reachable SCP, queues them all on a single static command manager,
 * and sends the batch either synchronously, with an optional download log, or asynchronously with
 * HandleCommandResult as the callback. Unset values are held as IDConstants.NOT_SET_SHORT or
 * DateTime.MinValue and become database nulls on write.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Cardholders;
using TelmeVan.Common;
using TelmeVan.Common.JournalHandlers;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Licensing;
using TelmeVan.Logging;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Nde;
using TelmeVan.Types;
using TelmeVan.Utilities;
using CardFunction = TelmeVan.Premisys.Nde.CardFunction;
using DownloadLog = TelmeVan.Access.Common.DownloadLog;

namespace TelmeVan.AccessUI.Objects
{
    public class Card: AccessBO
    {
        /// <summary>
        /// Shared by every Card and every call of SendCardBlockToPanel. Commands from all cards in
        /// a block accumulate here and go out in one batch, and HandleCommandResult reads its
        /// failure list, so overlapping sends use the same queue.
        /// </summary>
        private static readonly MercuryCmdManager CommandManager = new MercuryCmdManager();

        /// <summary>
        /// Both constructors start a card at New, and Create and a successful Read set Unmodified.
        /// Update, Delete and the panel methods in this class leave the value unchanged.
        /// </summary>
        public enum SaveStateType
        {
            Unmodified,
            New,
            Update,
            Delete
        };

        /// <summary>
        /// This variable holds the maximum possible number of access levels.
        /// </summary>
        private readonly int _maxAccessLevels = -1;

        /// <summary>
        /// This variable holds the maxmimum possible number of precision access levels.
        /// </summary>
        private readonly int _maxPrecisionAccessLevels = -1;

        public const int CARD_ICON_INDEX = 33;
        /// <summary>
        /// CardHolderID and CardNumber together locate the card row for Read and
        /// UpdateAdditionalCardFields. CardNumber alone keys the access-group, user-level,
        /// ACR-assignment and credential-command rows.
        /// </summary>
        public long CardHolderID { get; set; }
        public long CardNumber { get; set; }
        public string EncodedData { get; set; }
        /// <summary>
        /// Written to the database unchanged and sent as the panel card flags. IsCardDownloadActive
        /// tests one flag bit of this value.
        /// </summary>
        public short Flags { get; set; }
        /// <summary>
        /// IDConstants.NOT_SET_SHORT means no issue code. It is saved as DBNull and sent to panels
        /// as -1, and Read maps a null column back to the same constant.
        /// </summary>
        public short IssueCode { get; set; }
        public string PIN { get; set; }
        /// <summary>
        /// NOT_SET_SHORT means no location and is saved as DBNull. For panels,
        /// GetAccessAreaMercuryIndex turns the value into that SCP's area index, or -1 when no
        /// assigned area matches.
        /// </summary>
        public short AntiPassbackLocation { get; set; }
        /// <summary>
        /// NOT_SET_SHORT is saved as DBNull and sent to panels as a use count of -1.
        /// </summary>
        public short UseCount { get; set; }
        /// <summary>
        /// DateTime.MinValue means not set; such a date is saved as DBNull, and Read turns a null
        /// column back into MinValue. On the panel an unset activation is sent as 0 seconds and an
        /// unset deactivation as -1.
        /// </summary>
        public DateTime ActivationDate { get; set; }
        public DateTime DeactivationDate { get; set; }
        /// <summary>
        /// VacationEndDate is never stored. Read derives it as VacationStartDate plus VacationDays,
        /// so a start with 5 days gives an end five days later. Only the start and the day count
        /// are saved and sent to panels.
        /// </summary>
        public DateTime VacationStartDate { get; set; }
        public DateTime VacationEndDate { get; set; }
        public short VacationDays { get; set; }
        /// <summary>
        /// TemporaryUpgradeEndDate is likewise derived by Read, and only when the day count is
        /// above zero. Day counts of zero or less are saved as DBNull.
        /// </summary>
        public DateTime TemporaryUpgradeStartDate { get; set; }
        public DateTime TemporaryUpgradeEndDate { get; set; }
        public short TemporaryUpgradeDays { get; set; }
        public List<AccessGroupGlobal> AccessGroups { get; set; }
        public List<CardAcrAssignment> AcrAssignments { get; set; }
        /// <summary>
        /// Index i corresponds to database slot i+1. When a slot holds a positive user-level id,
        /// the panel receives UserLevelValue at the same index; otherwise it receives the id
        /// itself. UserLevelValue is indexed by UserLevels' length, so it must be at least as long.
        /// </summary>
        public short[] UserLevels { get; set; }
        public short[] UserLevelValue { get; set; }
        /// <summary>
        /// Starts as an empty list, so UpdateCredentialCommands can iterate it for a new card. Read
        /// replaces it with the stored commands for this card number. Update deletes stored
        /// commands whose ids are missing here and inserts those with id 0.
        /// </summary>
        public List<CredentialCommand> Commands { get; set; } = new List<CredentialCommand>();
        /// <summary>
        /// Base for panel activation and deactivation times, which are sent as whole seconds since
        /// this instant.
        /// </summary>
        private readonly DateTime _timeSince1970 = new DateTime(1970, 01, 01, 0, 0, 0, DateTimeKind.Utc);
        /// <summary>
        /// Base for panel vacation and temporary-upgrade dates, which are sent as whole days since
        /// this instant.
        /// </summary>
        private readonly DateTime _timeSince1900 = new DateTime(1900, 01, 01, 0, 0, 0, DateTimeKind.Utc);
        public int PrecisionAccess { get; set; }
        /// <summary>
        /// Saved with the card. A card made by the copy constructor is never primary.
        /// </summary>
        public bool IsPrimary { get; set; }
        public string ExtraField1 { get; set; }
        public string ExtraField2 { get; set; }
        public string ExtraField3 { get; set; }
        /// <summary>
        /// Saved through SqlParamHelper.SetDateTime. Read uses DataConstants.NullDateTime when the
        /// column is null.
        /// </summary>
        public DateTime IssueDate { get; set; }
        /// <summary>
        /// Create reads BadgeType.BadgeType_ID with no null test, so this must be set before
        /// Create; the first constructor supplies an empty BadgeType. Update sends DBNull when it
        /// is null or its id is 0.
        /// </summary>
        public BadgeType BadgeType { get; set; }
        public SaveStateType SaveState { get; set; }
        /// <summary>
        /// True from both constructors and set to false by a successful Read.
        /// </summary>
        public bool IsNewCard { get; set; }

        //overload for Name accessor due to the 'Name' property not existing in the DB table
        public override String Name { get { return CardNumber.ToString(); } set { CardNumber = Int64.Parse(value); }}
        /// <summary>
        /// True only when every bit of CardFlags.Bit0 is also set in Flags; the other bits of Flags
        /// do not affect the result.
        /// </summary>
        public bool IsCardDownloadActive
        {
            get
            {
                return (Convert.ToInt16(Flags & Convert.ToInt16(CardFlags.Bit0)) == Convert.ToInt16(CardFlags.Bit0));
            }
        }
        public bool DownloadTheCard { get; set; }

        #region NDE Specific Fields

        /// <summary>
        /// Create sends SiteCode, NdeCardFunction and EngageIssueCode only when EngageIsLicensed is
        /// true and sends DBNull otherwise, but always sends NdeCardFormat. Update writes all of
        /// them through UpdateAdditionalCardFields whatever the license. Read fills them from the
        /// Cards table rather than from the ID_CardRead result.
        /// </summary>
        public CardFunction NdeCardFunction { get; set; }
        public int SiteCode { get; set; }
        public EngageCardFormats.Nde.LockCardFormat NdeCardFormat { get; set; }

        public bool CheckInExempt { get; set; }
        /// <summary>
        /// Null means no Engage issue code. It is saved as DBNull and copied as null onto
        /// credential-command assignment fields.
        /// </summary>
        public int? EngageIssueCode { get; set; }
        #endregion

        #region Constructors

        /// <summary>
        /// This constructor initializes new instance of the 
        /// <see cref="TelmeVan.AccessUI.Objects.Card"/> class.
        /// </summary>
        /// <param name="nodeId">
        /// Instance node id
        /// </param>
        /// <param name="parent">
        /// Node parent object
        /// </param>
        /// <param name="cardholderId">
        /// Card holder id
        /// </param>
        /// <param name="cardNumber">
        /// Card number
        /// </param>
        public Card(int nodeId, Object parent, long cardholderId, long cardNumber)
            : base(nodeId, parent)
        {
            DownloadTheCard = true;
            PIN = string.Empty;
            // Both limits are Lookup counts read once per instance. They size the panel arrays
            // built in SendCardBlockToPanel and GetSCPAccesLevels.
            _maxAccessLevels = Lookup.ReadMaxCount("ALVL_EXTD");
            _maxPrecisionAccessLevels = Lookup.ReadMaxCount("ACR_PER_SCP");
            CardHolderID = cardholderId;
            CardNumber = cardNumber;
            IsNewCard = true;
            Flags = 0;
            // AcrAssignments is not created here and stays null until Read or a caller sets it.
            // WriteCardAcrAssignments treats null as no assignments.
            AccessGroups = new List<AccessGroupGlobal>();
            // Unset sentinels, so a new card saves these fields as DBNull unless they are changed.
            IssueCode = IDConstants.NOT_SET_SHORT;
            AntiPassbackLocation = IDConstants.NOT_SET_SHORT;
            SaveState = SaveStateType.New;
            BadgeType = new BadgeType();
            // Seven slots, matching ReadUserLevels, which also allocates seven, and
            // WriteUserLevels, which writes one row per slot.
            UserLevels = new short[7];
            for (int x = 0; x < UserLevels.Length; x++)
                UserLevels[x] = 0;
            UserLevelValue = new short[7];
            for (int x = 0; x < UserLevelValue.Length; x++)
                UserLevelValue[x] = 0;
        }
        /// <summary>
        /// Builds an unsaved copy that has no tree node (node id int.MinValue, no parent) and state
        /// New. Calling Create on it inserts it through ID_CardCreate as a card of its own.
        /// </summary>
        public Card( Card cardCopy )
            : base( int.MinValue, null )
        {
            DownloadTheCard = true;
            _maxAccessLevels = Lookup.ReadMaxCount("ALVL_EXTD");
            _maxPrecisionAccessLevels = Lookup.ReadMaxCount("ACR_PER_SCP");
            CardHolderID = cardCopy.CardHolderID;
            CardNumber = cardCopy.CardNumber;
            Flags = cardCopy.Flags;
            IssueCode = cardCopy.IssueCode;
            PIN = cardCopy.PIN;
            AntiPassbackLocation = cardCopy.AntiPassbackLocation;
            UseCount = cardCopy.UseCount;
            ActivationDate = cardCopy.ActivationDate;
            DeactivationDate = cardCopy.DeactivationDate;
            VacationStartDate = cardCopy.VacationStartDate;
            VacationEndDate = cardCopy.VacationEndDate;
            VacationDays = cardCopy.VacationDays;
            TemporaryUpgradeStartDate = cardCopy.TemporaryUpgradeStartDate;
            TemporaryUpgradeEndDate = cardCopy.TemporaryUpgradeEndDate;
            TemporaryUpgradeDays = cardCopy.TemporaryUpgradeDays;
            // Arrays are reference types, so the copy and the source share the same UserLevels and
            // UserLevelValue arrays; changing a slot in one changes the other.
            UserLevels = cardCopy.UserLevels;
            UserLevelValue = cardCopy.UserLevelValue;
            PrecisionAccess = cardCopy.PrecisionAccess;
            ExtraField1 = cardCopy.ExtraField1;
            ExtraField2 = cardCopy.ExtraField2;
            ExtraField3 = cardCopy.ExtraField3;
            IssueDate = cardCopy.IssueDate;
            NdeCardFunction = cardCopy.NdeCardFunction;
            SiteCode = cardCopy.SiteCode;
            NdeCardFormat = cardCopy.NdeCardFormat;
            EncodedData = cardCopy.EncodedData;
            CheckInExempt = cardCopy.CheckInExempt;
            EngageIssueCode = cardCopy.EngageIssueCode;
            // The badge type is re-read from the database by id rather than shared. A null source
            // badge stays null and must be replaced before Create, because Create reads its id.
            BadgeType = cardCopy.BadgeType == null ? null:BadgeType.Read(cardCopy.BadgeType.BadgeType_ID);
            AccessGroups = new List<AccessGroupGlobal>();
            // Groups are rebuilt from their ids, so editing the copy's list does not touch the
            // source's list.
            foreach ( AccessGroupGlobal group in cardCopy.AccessGroups )
            {
                AccessGroups.Add( new AccessGroupGlobal( group.AccessGroupID ) );
            }
            AcrAssignments = new List<CardAcrAssignment>();
            // Each ACR assignment is copied field by field. The source's AcrAssignments must not
            // be null here.
            foreach ( var item in cardCopy.AcrAssignments )
            {
                AcrAssignments.Add(new CardAcrAssignment
                {
                    AcrName = item.AcrName,
                    NodeId = item.NodeId,
                    NamespaceId = item.NamespaceId
                });
            }
            // Commands are not copied and keep their empty default.
            IsPrimary = false;
            IsNewCard = true;
            SaveState = SaveStateType.New;
        }
        #endregion

        #region Public Methods

        [Localizable( false )]
        public override void Create()
        {
            // ID_CardCreate inserts the row, and only then are access groups and user levels
            // written by card number. Any exception goes to the handler and is always rethrown.
            // Read, Update and Delete rethrow only when the handler returns true.
            try
            {
                using ( var connection = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
                {
                    connection.Open();

                    var command = new SqlCommand( "ID_CardCreate", connection ) { CommandType = CommandType.StoredProcedure };

                    var cardHolderId = new SqlParameter( "@CardHolder_ID", SqlDbType.BigInt );
                    var cardNumber = new SqlParameter( "@Card_Number", SqlDbType.BigInt );
                    var issueCode = new SqlParameter( "@Issue_Code", SqlDbType.SmallInt );
                    var pINNumber = new SqlParameter( "@PinNumber", SqlDbType.NVarChar, 15 );
                    var activationTime = new SqlParameter( "@Activation_Time", SqlDbType.DateTime );
                    var deactivationTime = new SqlParameter( "@Deactivation_Time", SqlDbType.DateTime );
                    var vacationDate = new SqlParameter( "@Vacation_Date", SqlDbType.DateTime );
                    var vacationDays = new SqlParameter( "@Vacation_Days", SqlDbType.SmallInt );
                    var tempUpgradeDate = new SqlParameter( "@TemporaryUpgrade_Date", SqlDbType.DateTime );
                    var tempUpgradeDays = new SqlParameter( "@TemporaryUpgrade_Days", SqlDbType.SmallInt );
                    var flags = new SqlParameter( "@Flags", SqlDbType.SmallInt );
                    var isPrimary = new SqlParameter( "@IsPrimary", SqlDbType.Bit );
                    var useCount = new SqlParameter( "@UseCount", SqlDbType.SmallInt );
                    var antiPassbackLoc = new SqlParameter( "@APBLocation", SqlDbType.SmallInt );
                    var badgeTypeId = new SqlParameter( "@BadgeType_ID", SqlDbType.SmallInt );
                    var extraField1 = new SqlParameter( "@ExtraField1", SqlDbType.NVarChar, 255 );
                    var extraField2 = new SqlParameter( "@ExtraField2", SqlDbType.NVarChar, 255 );
                    var extraField3 = new SqlParameter( "@ExtraField3", SqlDbType.NVarChar, 255 );
                    var issueDate = new SqlParameter( "@IssueDate", SqlDbType.DateTime );
                    var userName = new SqlParameter( "User_Name", SqlDbType.NVarChar, 50 );
                    var ndeFormat = new SqlParameter("@NdeCardFormat", SqlDbType.SmallInt);
                    var siteCode = new SqlParameter("@SiteCode", SqlDbType.Int);
                    var ndeFunction = new SqlParameter("@NdeFunction", SqlDbType.SmallInt);
                    var encodedData = new SqlParameter("@EncodedData", SqlDbType.NVarChar, 200);
                    var checkInExempt = new SqlParameter("@CheckInExempt", SqlDbType.Bit);
                    var engageIssue = new SqlParameter("EngageIssueCode", SqlDbType.Int);



                    cardHolderId.Value = CardHolderID;
                    cardNumber.Value = CardNumber;
                    // Each optional value maps its unset form to DBNull: NOT_SET_SHORT for codes
                    // and locations, DateTime.MinValue for dates, and zero or less for day counts.
                    // For example, VacationDays 0 is stored as null and 3 is stored as 3.
                    if (IssueCode != IDConstants.NOT_SET_SHORT)
                        issueCode.Value = IssueCode;
                    else
                        issueCode.Value = DBNull.Value;

                    SqlParamHelper.SetString( pINNumber, PIN );
                    
                    if( ActivationDate != DateTime.MinValue )
                        activationTime.Value = ActivationDate;
                    else
                        activationTime.Value = DBNull.Value;

                    if( DeactivationDate != DateTime.MinValue )
                        deactivationTime.Value = DeactivationDate;
                    else
                        deactivationTime.Value = DBNull.Value;

                    if( VacationStartDate != DateTime.MinValue )
                        vacationDate.Value = VacationStartDate;
                    else
                        vacationDate.Value = DBNull.Value;

                    if( VacationDays > 0 )
                        vacationDays.Value = VacationDays;
                    else
                        vacationDays.Value = DBNull.Value;

                    if( TemporaryUpgradeStartDate != DateTime.MinValue )
                        tempUpgradeDate.Value = TemporaryUpgradeStartDate;
                    else
                        tempUpgradeDate.Value = DBNull.Value;

                    if( TemporaryUpgradeDays > 0 )
                        tempUpgradeDays.Value = TemporaryUpgradeDays;
                    else
                        tempUpgradeDays.Value = DBNull.Value;

                    flags.Value = Flags;
                    isPrimary.Value =IsPrimary;

                    if( UseCount != IDConstants.NOT_SET_SHORT )
                        useCount.Value = UseCount;
                    else
                        useCount.Value = DBNull.Value;

                    if( AntiPassbackLocation != IDConstants.NOT_SET_SHORT )
                        antiPassbackLoc.Value = AntiPassbackLocation;
                    else
                        antiPassbackLoc.Value = DBNull.Value;

                    // Without an Engage license, the site code, NDE function and Engage issue code
                    // are stored as null. NdeCardFormat, EncodedData and CheckInExempt are sent in
                    // either case.
                    if (!((IApplicationLicenseInfo)AppContext.One.Settings).EngageIsLicensed)
                    {
                        siteCode.Value = DBNull.Value;
                        ndeFunction.Value = DBNull.Value;
                        engageIssue.Value = DBNull.Value;
                    }
                    else
                    {
                        siteCode.Value = SiteCode;
                        ndeFunction.Value = NdeCardFunction;
                        if (!EngageIssueCode.HasValue)
                        {
                            engageIssue.Value = DBNull.Value;
                        }
                        else
                        {
                            engageIssue.Value = EngageIssueCode;
                        }
                    }
                    SqlParamHelper.SetString( encodedData, EncodedData );
                    checkInExempt.Value = CheckInExempt;

                    SqlParamHelper.SetShort(badgeTypeId, BadgeType.BadgeType_ID);
                    SqlParamHelper.SetString(extraField1, ExtraField1);
                    SqlParamHelper.SetString(extraField2, ExtraField2);
                    SqlParamHelper.SetString(extraField3, ExtraField3);
                    SqlParamHelper.SetDateTime(issueDate, IssueDate);
                    
                    // The current application user is passed with the write, as in Update and
                    // Delete.
                    userName.Value = AppContext.One.Settings.Username;
                    ndeFormat.Value = NdeCardFormat;

                    command.Parameters.Add( cardNumber );
                    command.Parameters.Add( cardHolderId );
                    command.Parameters.Add( issueCode );
                    command.Parameters.Add( pINNumber );
                    command.Parameters.Add( activationTime );
                    command.Parameters.Add( deactivationTime );
                    command.Parameters.Add( vacationDate );
                    command.Parameters.Add( vacationDays );
                    command.Parameters.Add( tempUpgradeDate );
                    command.Parameters.Add( tempUpgradeDays );
                    command.Parameters.Add( flags );
                    command.Parameters.Add( isPrimary );
                    command.Parameters.Add( useCount );
                    command.Parameters.Add( antiPassbackLoc );
                    command.Parameters.Add(badgeTypeId);
                    command.Parameters.Add(extraField1);
                    command.Parameters.Add(extraField2);
                    command.Parameters.Add(extraField3);
                    command.Parameters.Add(issueDate);

                    command.Parameters.Add( userName );
                    command.Parameters.Add(ndeFormat);

                    command.Parameters.Add(siteCode);
                    command.Parameters.Add(ndeFunction);
                    command.Parameters.Add(encodedData);
                    command.Parameters.Add(checkInExempt);
                    command.Parameters.Add(engageIssue);

                    // WriteAccessGroups loads the card by number through
                    // TelmeVan.Premisys.Card.Read, so it runs only after this insert.
                    command.ExecuteNonQuery();
                    WriteAccessGroups();
                    WriteUserLevels();
                    // Set to Unmodified only after all three writes succeed. A failure leaves the
                    // state as it was before the exception is rethrown.
                    SaveState = SaveStateType.Unmodified;                    
                }

                // Logged only after the connection block completes, so a failed create is not
                // logged as created.
                AppContext.One.Logger.ServerLog( string.Format( "The card {0} was created.", CardNumber ), Category.CONFIGURATION );
            }
            catch( Exception e )
            {
                AppContext.One.ExHandler.Handle( e );
                throw;
            }
        }

        /// <summary>
        /// Loads the card row by holder id and number, then the NDE fields from the Cards table,
        /// then groups, user levels, ACR assignments and credential commands, all through one data
        /// context. When no row matches, nothing on the object changes, SaveState included.
        /// </summary>
        public override void Read()
        {
            try
            {
                using ( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
                {
                    ID_CardReadResult results = ctx.ID_CardRead( CardHolderID, CardNumber ).FirstOrDefault();
                    if( results != null )
                    {
                        CardNumber = results.Card_Number;
                        CardHolderID = results.CardHolder_ID;
                        // Null columns become the same sentinels that the save methods turn back
                        // into DBNull, so a read followed by a save keeps them null.
                        IssueCode = results.Issue_Code ?? IDConstants.NOT_SET_SHORT;
                        PIN = results.PinNumber ?? string.Empty;
                        ActivationDate = results.Activation_Time != null ? results.Activation_Time.GetValueOrDefault() : DateTime.MinValue;
                        DeactivationDate = results.DeactivationDate != null ? results.DeactivationDate.GetValueOrDefault() : DateTime.MinValue;
                        VacationStartDate = results.Vacation_Date != null ? results.Vacation_Date.GetValueOrDefault() : DateTime.MinValue;
                        VacationDays = results.Vacation_Days ?? IDConstants.NOT_SET_SHORT;

                        // The end date is derived only when the start is neither MinValue nor the
                        // fixed date compared here, and only with a set day count. For example, a
                        // start with VacationDays 3 gives an end three days later. A set start
                        // with unset days leaves VacationEndDate at its previous value.
                        if (VacationStartDate != new DateTime(2007, 1, 1) && VacationStartDate != DateTime.MinValue)
                        {
                            if (VacationDays != IDConstants.NOT_SET_SHORT)

                                VacationEndDate = VacationStartDate.AddDays(VacationDays);
                        }
                        else
                        {
                            VacationEndDate = DateTime.MinValue;
                        }
                        
                        TemporaryUpgradeStartDate = results.TemporaryUpgrade_Date != null ? results.TemporaryUpgrade_Date.GetValueOrDefault() : DateTime.MinValue;
                        TemporaryUpgradeDays = results.TemporaryUpgrade_Days ?? IDConstants.NOT_SET_SHORT;

                        // The temporary upgrade is derived the same way, but only a day count
                        // above zero gives an end date; otherwise the previous end date stays.
                        if (TemporaryUpgradeStartDate != DateTime.MinValue)
                        {
                            if (TemporaryUpgradeDays > 0)
                            {
                                TemporaryUpgradeEndDate = TemporaryUpgradeStartDate.AddDays(TemporaryUpgradeDays);
                            }
                        }
                        else
                        {
                            TemporaryUpgradeEndDate = DateTime.MinValue;
                        }

                        // Null flags are read as 0.
                        Flags = results.Flags.GetValueOrDefault();
                        UseCount = results.Use_Count ?? IDConstants.NOT_SET_SHORT;
                        IsPrimary = results.IsPrimary ?? false;
                        AntiPassbackLocation = results.APB_Location ?? IDConstants.NOT_SET_SHORT;
                        // A null badge id gives an empty BadgeType rather than null, so Create and
                        // Update can still read its id after Read.
                        BadgeType = results.BadgeType_ID == null ? new BadgeType() : BadgeType.Read((short)results.BadgeType_ID);
                        ExtraField1 = results.ExtraField1;
                        ExtraField2 = results.ExtraField2;
                        ExtraField3 = results.ExtraField3;
                        IssueDate = results.IssueDate ?? DataConstants.NullDateTime;
                       

                        // Marked as saved before the secondary loads run, so if one of them
                        // throws, the state is already Unmodified.
                        IsNewCard = false;
                        SaveState = SaveStateType.Unmodified;

                        // The NDE/Engage columns come from the Cards row with the same holder and
                        // number. A nullable column that is null leaves the current property value
                        // in place, while the format, encoded data and check-in flag are always
                        // assigned.
                        var card = ctx.Cards.FirstOrDefault(s => s.CardHolder_ID == CardHolderID && s.Card_Number == CardNumber);
                        if (card != null)
                        {
                            if (card.NdeFunction != null)
                            {
                                NdeCardFunction = (CardFunction)card.NdeFunction;
                            }
                            if (card.SiteCode != null)
                                SiteCode = card.SiteCode.Value;

                            NdeCardFormat = (EngageCardFormats.Nde.LockCardFormat)card.NdeCardFormat;
                            EncodedData = card.EncodedData;
                            CheckInExempt = card.CheckInExempt;
                            if (card.EngageIssueCode != null)
                                EngageIssueCode = card.EngageIssueCode.Value;
                        }
                            
                        
                        
                        // Each helper replaces its list wholesale, so earlier in-memory edits to
                        // groups, levels, ACR assignments and commands are discarded.
                        ReadAccessGroups(ctx, CardNumber);
                        ReadUserLevels(ctx);
                        ReadCardAcrAssignments(ctx, CardNumber);
                        // Commands are matched on CredentialNumber only, not on the holder id.
                        Commands = ctx.CredentialCommands.Where(x => x.CredentialNumber == CardNumber).ToList();
                    }
                }
            }
            catch( Exception e )
            {
                // When the handler returns false the exception is swallowed, and a failed Read can
                // leave the object partly filled.
                if( AppContext.One.ExHandler.Handle( e ) )
                    throw;
            }
        }

        [Localizable( false )]
        public override void Update()
        {
            // ID_CardUpdate writes the stored-procedure fields. The NDE/Engage fields, access
            // groups, user levels, ACR assignments and credential commands are then written in
            // separate steps, each with its own connection or context. A failure in a later step
            // leaves the earlier steps committed.
            try
            {
                using ( var connection = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
                {
                    connection.Open();

                    var command = new SqlCommand( "ID_CardUpdate", connection ) { CommandType = CommandType.StoredProcedure };

                    var cardHolderId = new SqlParameter( "@CardHolder_ID", SqlDbType.BigInt );
                    var cardNumber = new SqlParameter( "@Card_Number", SqlDbType.BigInt );
                    var issueCode = new SqlParameter( "@Issue_Code", SqlDbType.SmallInt );
                    var pINNumber = new SqlParameter( "@PinNumber", SqlDbType.NVarChar, 15 );
                    var activationTime = new SqlParameter( "@Activation_Time", SqlDbType.DateTime );
                    var deactivationTime = new SqlParameter( "@Deactivation_Time", SqlDbType.DateTime );
                    var vacationDate = new SqlParameter( "@Vacation_Date", SqlDbType.DateTime );
                    var vacationDays = new SqlParameter( "@Vacation_Days", SqlDbType.SmallInt );
                    var tempUpgradeDate = new SqlParameter( "@TemporaryUpgrade_Date", SqlDbType.DateTime );
                    var tempUpgradeDays = new SqlParameter( "@TemporaryUpgrade_Days", SqlDbType.SmallInt );
                    var flags = new SqlParameter( "@Flags", SqlDbType.SmallInt );
                    var isPrimary = new SqlParameter( "@IsPrimary", SqlDbType.Bit );
                    var useCount = new SqlParameter( "@UseCount", SqlDbType.SmallInt );
                    var antiPassbackLoc = new SqlParameter( "@APBLocation", SqlDbType.SmallInt );
                    var badgeTypeId = new SqlParameter( "@BadgeType_ID", SqlDbType.SmallInt );
                    var extraField1 = new SqlParameter( "@ExtraField1", SqlDbType.NVarChar, 255 );
                    var extraField2 = new SqlParameter( "@ExtraField2", SqlDbType.NVarChar, 255 );
                    var extraField3 = new SqlParameter( "@ExtraField3", SqlDbType.NVarChar, 255 );
                    var issueDate = new SqlParameter( "@IssueDate", SqlDbType.DateTime );
                    var userName = new SqlParameter( "User_Name", SqlDbType.NVarChar, 50 );

                    cardHolderId.Value = CardHolderID;
                    cardNumber.Value = CardNumber;
                    if (IssueCode != IDConstants.NOT_SET_SHORT)
                        issueCode.Value = IssueCode;
                    else
                        issueCode.Value = DBNull.Value;

                    SqlParamHelper.SetString( pINNumber, PIN );

                    if( ActivationDate != DateTime.MinValue )
                        activationTime.Value = ActivationDate;
                    else
                        activationTime.Value = DBNull.Value;

                    if( DeactivationDate != DateTime.MinValue )
                        deactivationTime.Value = DeactivationDate;
                    else
                        deactivationTime.Value = DBNull.Value;

                    if( VacationStartDate != DateTime.MinValue )
                        vacationDate.Value = VacationStartDate;
                    else
                        vacationDate.Value = DBNull.Value;

                    if( VacationDays > 0 )
                        vacationDays.Value = VacationDays;
                    else
                        vacationDays.Value = DBNull.Value;

                    if( TemporaryUpgradeStartDate != DateTime.MinValue )
                        tempUpgradeDate.Value = TemporaryUpgradeStartDate;
                    else
                        tempUpgradeDate.Value = DBNull.Value;

                    if( TemporaryUpgradeDays > 0 )
                        tempUpgradeDays.Value = TemporaryUpgradeDays;
                    else
                        tempUpgradeDays.Value = DBNull.Value;

                    flags.Value = Flags;
                    isPrimary.Value = IsPrimary;

                    if( UseCount != IDConstants.NOT_SET_SHORT )
                        useCount.Value = UseCount;
                    else
                        useCount.Value = DBNull.Value;

                    if( AntiPassbackLocation != IDConstants.NOT_SET_SHORT )
                        antiPassbackLoc.Value = AntiPassbackLocation;
                    else
                        antiPassbackLoc.Value = DBNull.Value;

                    // A badge id of 0 is treated as no badge and stored as null.
                    if (BadgeType == null || (BadgeType != null && BadgeType.BadgeType_ID == 0))
                    {
                        badgeTypeId.Value = DBNull.Value;
                    }
                    else
                    {
                        SqlParamHelper.SetShort(badgeTypeId, BadgeType.BadgeType_ID);
                    }

                    SqlParamHelper.SetString(extraField1, ExtraField1);
                    SqlParamHelper.SetString(extraField2, ExtraField2);
                    SqlParamHelper.SetString(extraField3, ExtraField3);
                    SqlParamHelper.SetDateTime(issueDate, IssueDate);
                    userName.Value = AppContext.One.Settings.Username;


                    command.Parameters.Add( cardNumber );
                    command.Parameters.Add( cardHolderId );
                    command.Parameters.Add( issueCode );
                    command.Parameters.Add( pINNumber );
                    command.Parameters.Add( activationTime );
                    command.Parameters.Add( deactivationTime );
                    command.Parameters.Add( vacationDate );
                    command.Parameters.Add( vacationDays );
                    command.Parameters.Add( tempUpgradeDate );
                    command.Parameters.Add( tempUpgradeDays );
                    command.Parameters.Add( flags );
                    command.Parameters.Add( isPrimary );
                    command.Parameters.Add( useCount );
                    command.Parameters.Add( antiPassbackLoc );
                    command.Parameters.Add(badgeTypeId);
                    command.Parameters.Add(extraField1);
                    command.Parameters.Add(extraField2);
                    command.Parameters.Add(extraField3);
                    command.Parameters.Add(issueDate);
                    command.Parameters.Add( userName );

                    command.ExecuteNonQuery();
                    // The fields that ID_CardUpdate does not take are written here through the
                    // data context. This is how Update covers the NDE fields that Create passes as
                    // procedure parameters.
                    UpdateAdditionalCardFields();
                    WriteAccessGroups();
                    WriteUserLevels();
                    // Unlike Create, Update also rewrites the ACR assignments and credential
                    // commands.
                    WriteCardAcrAssignments();
                    UpdateCredentialCommands();
                }

                // With Engage licensed, the site code just saved is remembered as the
                // LastUsedNdeSiteCode configuration value.
                if( ((IApplicationLicenseInfo)AppContext.One.Settings).EngageIsLicensed )
                {
                    ConfigValue.WriteValue("LastUsedNdeSiteCode", SiteCode);  
                }

                AppContext.One.Logger.ServerLog( string.Format( "The card {0} was updated.", CardNumber ), Category.CONFIGURATION );
            }
            catch( Exception e )
            {
                if( AppContext.One.ExHandler.Handle( e ) )
                    throw;
            }
        }

        [Localizable( false )]
        public override void Delete()
        {
            // Removes the card row through ID_CardDelete with the current user name. It sends
            // nothing to panels; DeleteCardFromPanel does that separately.
            try
            {
                using( var connection = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
                {
                    connection.Open();

                    var command = new SqlCommand( "ID_CardDelete", connection ) { CommandType = CommandType.StoredProcedure };

                    var cardholderId = new SqlParameter( "@CardHolder_ID", SqlDbType.BigInt ) { Value = CardHolderID };
                    command.Parameters.Add( cardholderId );

                    var cardNumber = new SqlParameter( "@Card_Number", SqlDbType.BigInt ) { Value = CardNumber };
                    command.Parameters.Add( cardNumber );

                    var userName = new SqlParameter( "User_Name", SqlDbType.NVarChar, 50 ) { Value = AppContext.One.Settings.Username };
                    command.Parameters.Add( userName );

                    command.ExecuteNonQuery();
                }

                AppContext.One.Logger.ServerLog( string.Format( "The card {0} was deleted.", CardNumber ), Category.CONFIGURATION );
            }
            catch( Exception e )
            {
                if( AppContext.One.ExHandler.Handle( e ) )
                    throw;
            }
        }

        /// <summary>
        /// Shows CardProperties for this card with the current CardEntrySettings, and only an OK
        /// result saves, through Update. If an IDDataException is handled before the dialog
        /// returns, the result is Cancel. Other exception types propagate.
        /// </summary>
        public override DialogResult PropertiesDialog( ImageList masterList, bool newAddition )
        {
            var dr = DialogResult.Cancel;
            try
            {
                var settings = CardEntrySettings.Read();
                using( var dlg = new AccessUI.PropertiesDialogs.CardProperties( this, masterList, string.Empty, settings ) )
                {
                    dr = dlg.ShowDialog();

                    if( dr == DialogResult.OK )
                    {
                        Update();
                    }
                }
            }
            catch( IDDataException ex )
            {
                if( AppContext.One.ExHandler.Handle( ex ) )
                    throw;
            }

            return dr;
        }

        [Localizable( false )]
        public override Access.Common.PropertiesBase GetPropertiesDialog()
        {
            throw new Exception( "The method or operation is not implemented." );
        }

        [Localizable( false )]
        public void DeleteCardFromPanel( IAsi accessSystemInterface )
        {
            // Runs only when the installed product is not IAProductVersion.Masterstation and the
            // interface is present and available; otherwise it does nothing. Panels come from
            // GetDistinctSCPList, so only SCPs reached through the card's current access groups,
            // excluding access-area controllers, get a delete.
            if ( ((IApplicationLicenseInfo)AppContext.One.Settings).InstalledProduct != IAProductVersion.Masterstation
                && accessSystemInterface != null
                && accessSystemInterface.IsAvaliable )
            {
                var distinctScpList = GetDistinctSCPList(this);
                
                foreach (Int16 scp in distinctScpList)
                {
                    // Each delete is issued directly through the interface rather than queued on
                    // CommandManager, and a log line is written per panel.
                    accessSystemInterface.CardDeleteCommand(scp, CardNumber, null);

                    AppContext.One.Logger.ServerLog(
                        string.Format("The card with number {0} was deleted from panel {1}.", CardNumber, scp),
                        Category.OPERATION);
                }
            }
        }

        [Localizable( false )]
        public void SendCardToPanel( IAsi accessSystemInterface )
        {
            // Sends only this card, asynchronously and without a download log. Panel results are
            // handed to HandleCommandResult, not checked here.
            SendCardBlockToPanel( accessSystemInterface, new[] { this }, true, null );
            AppContext.One.Logger.ServerLog( string.Format( "The card with number {0} was sent to panel.", CardNumber ), Category.OPERATION );
        }

        /// <summary>
        /// Builds the panel fields once per card, then visits every SCP in the database. An SCP
        /// whose service computer cannot be resolved is skipped; an SCP where the card has access
        /// levels gets a create command, and any other SCP gets a delete. All commands go onto the
        /// shared CommandManager and are sent together at the end with a timeout value of 5000.
        /// </summary>
        public static void SendCardBlockToPanel( IAsi accessSystemInterface, Card[] blockCards, bool async, DownloadLog log )
        {
            try
            {
                // The same license and availability gate as DeleteCardFromPanel. When it fails,
                // nothing is queued or sent.
                if( ((IApplicationLicenseInfo)AppContext.One.Settings).InstalledProduct != IAProductVersion.Masterstation
                    &&  accessSystemInterface != null
                    && accessSystemInterface.IsAvaliable )
                {
                    foreach( Card card in blockCards )
                    {
                        //Need to contruct a block to send to the panel
                        //User levels
                        // This function translates the user levels for a card into a structure 
                        // format cam_user_level_tpye[8]
                        var user_levels = new short[card._maxAccessLevels];
                        // Slots beyond the card's UserLevels length are 0. For example, with a
                        // maximum of 8, UserLevels {4,0,...} and UserLevelValue {2,...}: slot 0
                        // sends 2 because the level id is positive, slot 1 sends 0, and slot 7
                        // sends 0 as padding.
                        for ( var count = 0; count < card._maxAccessLevels; count++ )
                        {
                            if (card.UserLevels.Length - 1 >= count)
                            {
                                if( card.UserLevels[count] > 0)
                                {
                                    user_levels[count] = card.UserLevelValue[count];
                                }
                                else
                                {
                                    user_levels[count] = card.UserLevels[count];
                                }
                            }
                            else
                            {
                                user_levels[count] = 0;
                            }
                        }

                        short card_flags = card.Flags;

                        long card_number = card.CardNumber;

                        // An unset issue code and an unset use count are both sent as -1 instead
                        // of the NOT_SET_SHORT constant.
                        int issue_code = -1;
                        if ( card.IssueCode != IDConstants.NOT_SET_SHORT )
                            issue_code = card.IssueCode;

                        string pin = card.PIN;
                        
                        short transaction = -1;
                        if ( card.UseCount != IDConstants.NOT_SET_SHORT )
                            transaction = card.UseCount;

                        int activation;
                        // Activation is whole seconds from the 1970 base, rounded by
                        // Convert.ToInt32, which throws OverflowException outside the Int32 range.
                        // For example, a date one day after the base gives 86400, and an unset
                        // date gives 0.
                        if( card.ActivationDate != DateTime.MinValue )
                        {
                            activation = Convert.ToInt32( ( card.ActivationDate - card._timeSince1970 ).TotalSeconds );
                        }
                        else
                        {
                            activation = 0;
                        }

                        int deactivation;
                        // An unset deactivation is sent as -1, whereas an unset activation is sent
                        // as 0.
                        if( card.DeactivationDate != DateTime.MinValue )
                        {
                            deactivation = Convert.ToInt32( ( card.DeactivationDate - card._timeSince1970 ).TotalSeconds );
                        }
                        else
                        {
                            deactivation = -1;
                        }

                        UInt16 vacation = 0;
                        // Only the date part counts, as whole days from the 1900 base; ten days
                        // after the base gives 10. A date at or before the base, including an
                        // unset MinValue, gives 0. Above 65535 days, Convert.ToUInt16 throws
                        // OverflowException.
                        TimeSpan vacationTimeSpan = card.VacationStartDate.Date - card._timeSince1900;
                        if (vacationTimeSpan.TotalDays > 0 )
                        { 
                            vacation = Convert.ToUInt16(vacationTimeSpan.TotalDays);
                        }

                        // Day counts are sent as stored, so a count that Read set to NOT_SET_SHORT
                        // goes out with that value.
                        short vacation_days = card.VacationDays;

                        UInt16 temporary = (UInt16)0;
                        TimeSpan temporaryTimeSpan = card.TemporaryUpgradeStartDate.Date - card._timeSince1900;
                        if (temporaryTimeSpan.TotalDays > 0)
                        {
                            temporary = Convert.ToUInt16(temporaryTimeSpan.TotalDays);
                        }

                        short temporary_days = card.TemporaryUpgradeDays;

                        // This function translates the ccess levels for a card into a structure 
                        // format  cam_alvl_prec_type[64]
                        var access = new short[card._maxPrecisionAccessLevels];
                        
                        // Access-level data for the card number is loaded once per card, and its
                        // SCP ids decide between create and delete for each panel.
                        List<TelmeVan.Premisys.Card.CardAccessLevelData> cardAccessLevelData = null;
                        using ( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
                        {
                            // Every SCP in the database is visited, not only those the card
                            // reaches, so a panel the card no longer has access to receives a
                            // delete.
                            var scps = ctx.SCPs.Select( controllers => controllers );

                            cardAccessLevelData = TelmeVan.Premisys.Card.EnumerateAccessLevels(card.CardNumber);

                            //List filled with SCP_ID's from the Card AccessGroups
                            var cardAccessLevelScpids = cardAccessLevelData.Select(a => a.scpID).Distinct().ToList();

                            foreach( var scp in scps )
                            {
                                // The delete command is built first because its SCP number is used
                                // for the service-computer lookup, even when a create is then sent
                                // instead.
                                var deleteCmd = new MERC_CMD_CARD_DELETE
                                {
                                    CardNumber = card_number,
                                    SCPNumber = scp.SCP_ID
                                };

                                // get active for delete too
                                string webServiceComputer;
                                // An SCP whose service computer cannot be resolved gets no command
                                // at all, neither create nor delete.
                                if ( !accessSystemInterface.GetPanelServiceComputer((Int32)deleteCmd.SCPNumber, out webServiceComputer) )
                                    continue;
                                
                                //Card and card's Access Groups have access to AccessLevel for the SCP
                                if (cardAccessLevelScpids.Contains(scp.SCP_ID))
                                {
                                    // The access-level indices and the anti-passback index are
                                    // both looked up per SCP.
                                    var alvl = GetSCPAccesLevels(scp.SCP_ID, card, cardAccessLevelData);

                                    var aprbloc = GetAccessAreaMercuryIndex(scp.SCP_ID, card.AntiPassbackLocation);

                                    // LastModified 0 and asset_group -1 are fixed values. The
                                    // eight freeform entries start empty, and only the first is
                                    // filled below.
                                    MERC_CMD_CARD_CREATE cardCreateCmd = new MERC_CMD_CARD_CREATE
                                    {
                                        scp_number = scp.SCP_ID,
                                        LastModified = 0,
                                        flags = card_flags,
                                        card_number = card_number,
                                        issue_code = issue_code,
                                        pin = pin,
                                        alvl = alvl,
                                        apb_loc = aprbloc,
                                        use_count = transaction,
                                        act_time = activation,
                                        dact_time = deactivation,
                                        vac_date = vacation,
                                        vac_days = vacation_days,
                                        tmp_date = temporary,
                                        tmp_days = temporary_days,
                                        user_level = user_levels,
                                        alvl_prec = access,
                                        asset_group = -1,
                                        freeform = new []
                                        {
                                            new MERC_CMD_CARD_CREATE.StringSizeConst128AsString(),
                                            new MERC_CMD_CARD_CREATE.StringSizeConst128AsString(),
                                            new MERC_CMD_CARD_CREATE.StringSizeConst128AsString(),
                                            new MERC_CMD_CARD_CREATE.StringSizeConst128AsString(),
                                            new MERC_CMD_CARD_CREATE.StringSizeConst128AsString(),
                                            new MERC_CMD_CARD_CREATE.StringSizeConst128AsString(),
                                            new MERC_CMD_CARD_CREATE.StringSizeConst128AsString(),
                                            new MERC_CMD_CARD_CREATE.StringSizeConst128AsString()
                                        }
                                    };
                                    // The first freeform entry carries EncodedData, converted by
                                    // AccessSystemInterface.EncodedCardDataBytes together with the
                                    // card number.
                                    cardCreateCmd.freeform[0].Value = AccessSystemInterface.EncodedCardDataBytes(card.EncodedData, cardCreateCmd.card_number);

                                    var command = new MercuryCmd( cardCreateCmd.scp_number, MercuryCfgCmnd.CMND_CREATE_CARD, cardCreateCmd, webServiceComputer );

                                    // Queued, not sent. Sending happens once, after every card in
                                    // the block has been processed.
                                    CommandManager.Add( command );
                                }
                                else
                                {
                                    //Card does NOT have any access to the SCP
                                    var command = new MercuryCmd( deleteCmd.SCPNumber, MercuryCfgCmnd.CMND_DELETE_CARD, deleteCmd, webServiceComputer );
                                    CommandManager.Add( command );
                                }
                            }
                        }
                    }

                    // Nothing is sent when no command was queued, for example when every SCP was
                    // skipped. With async, results go to HandleCommandResult. Otherwise the call
                    // waits for the results and, when a log is supplied, writes them to it through
                    // SCP.WriteLog.
                    if( CommandManager.HasPending )
                    {
                        if (async)
                        {
                            CommandManager.SendCommandsGetResultsAsync(5000, HandleCommandResult);
                        }
                        else
                        {
                            CommandManager.SendCommandsGetResults(5000);
                            if (log != null)
                                SCP.WriteLog(CommandManager, log);
                        }
                    }
                }
            }
            catch( Exception e )
            {
                if( AppContext.One.ExHandler.Handle( e ) )
                    throw;
            }
        }

        #endregion
        #region Private Methods
        /// <summary>
        /// This function returns the lookup id for the given access area.
        /// </summary>
        /// <param name="scpId">
        /// The id of the scp to get the access area lookup.
        /// </param>
        /// <param name="accessAreaId">
        /// The access area id to get the lookup for.
        /// </param>
        /// <returns>
        /// The lookup id, or -1 when the access area is not assigned.
        /// </returns>
        private static Int16 GetAccessAreaMercuryIndex( Int16 scpId, Int32 accessAreaId )
        {
            // -1 is also the result when the lookup has no table or the table has no rows.
            var lookupId = (Int16)(-1);

            // Get the assigned list for the controller
            var assignedLookup = Lookup.GetScpAssigned(scpId, "ID_AssignedAccessAreaLookup");

            // Find the lookup list id in the assigned access area list
            if ( assignedLookup.Tables.Count > 0 && assignedLookup.Tables[0].Rows.Count > 0 )
            {   
                // Search through the assigned access area rows to find the access area.
                foreach( DataRow row in assignedLookup.Tables[0].Rows )
                {
                    // Get the access area id for the current iteration
                    var areaId = Convert.ToInt32( row["AccessArea_ID"] );
                    // The first matching row wins. For example, with rows mapping AccessArea_ID 12
                    // to index 3 and 15 to index 4, accessAreaId 15 gives 4. A location that
                    // matches no row gives -1.
                    if ( accessAreaId == areaId )
                    {
                        // Found the appropriate access area, return the mercury index
                        lookupId = Convert.ToInt16( row["Mercury_AccessArea_Index"] );

                        // Exit the loop
                        break;
                    }
                }
            }
            
            return lookupId;
        }

        /// <summary>
        /// This function returns the scp ids for the given card.
        /// </summary>
        /// <param name="card">
        /// Card which needs to be sent.
        /// </param>
        /// <returns>
        /// The distinct scp ids.
        /// </returns>
        public static List<Int16> GetDistinctSCPList(Card card)
        {
            // Generate the list of distinct scp ids
            // Add distinct scpid's
            var scpIdList = new List<Int16>();
            // Controllers of type AccessArea are loaded first so that they can be excluded below.
            List<Int16> accessAreaAssociatedScps;
            using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                accessAreaAssociatedScps = ctx.SCPs.Where(s => s.SCPType_ID == (int)SCPType.AccessArea).Select(t => t.SCP_ID).ToList();
            }

            foreach (AccessGroupGlobal accgrp in card.AccessGroups)
            {
                foreach (TelmeVan.Premisys.AccessLevel alvl in accgrp.EnumerateAccessLevels())
                {
                    var scpid = Convert.ToInt16(alvl.SCP_ID);
                    // Keeps first-seen order without duplicates. For example, access levels on
                    // SCPs 3, 5 and 3, where 5 is an AccessArea controller, give [3]. A card with
                    // no access groups gives an empty list.
                    if (!(scpIdList.Contains(scpid))
                        && !(accessAreaAssociatedScps.Contains(scpid)))
                        scpIdList.Add(scpid);
                }
            }

            return scpIdList;
        }

        /// <summary>
        /// Slots left unfilled keep short.MaxValue. Groups are taken in the card's list order, and
        /// within each group the rows of cardAccessLevelData are taken in their order. A row counts
        /// when it belongs to that group and SCP and its Mercury_AccessLevel_Index is not yet used,
        /// until the array is full. For example, with a maximum of 4, where group A has indices 2
        /// and 7 on the SCP and group B has 7 and 9, the result is [2, 7, 9, short.MaxValue].
        /// </summary>
        private static short[] GetSCPAccesLevels(Int16 scpid, Card card, List<TelmeVan.Premisys.Card.CardAccessLevelData> cardAccessLevelData)
        {
            var alvl = new short[card._maxAccessLevels];
            for (var count = 0; count < card._maxAccessLevels; count++)
                alvl[count] = short.MaxValue;

            var count2 = 0;
            // The set stops two groups that share an access level from filling two slots with the
            // same index.
            var distinctMercuryAccessLevelIndices = new HashSet<Int16>();
            foreach (AccessGroupGlobal accgrp in card.AccessGroups)
            {
                foreach (TelmeVan.Premisys.Card.CardAccessLevelData accLvlDto in cardAccessLevelData)
                {
                    if (accLvlDto.AccessGroup_ID == accgrp.AccessGroupID
                         && accLvlDto.scpID == scpid
                         && count2 < card._maxAccessLevels
                         && !distinctMercuryAccessLevelIndices.Contains(accLvlDto.Mercury_AccessLevel_Index))
                    {
                        alvl[count2] = accLvlDto.Mercury_AccessLevel_Index;
                        distinctMercuryAccessLevelIndices.Add(accLvlDto.Mercury_AccessLevel_Index);
                        count2++;
                    }
                }
            }
            return alvl;
        }

        /// <summary>
        /// Replaces the list with one AccessGroupGlobal per row of ID_CardAccessGroupBelong, in the
        /// order returned. No rows gives an empty list, not null.
        /// </summary>
        private void ReadAccessGroups( PremisysDataContext db, long cardNumber )
        {
            AccessGroups = new List<AccessGroupGlobal>();
            List<ID_CardAccessGroupBelongResult> results = db.ID_CardAccessGroupBelong( cardNumber ).ToList();
            foreach( ID_CardAccessGroupBelongResult row in results )
            {
                AccessGroups.Add( new AccessGroupGlobal( row.AccessGroup_ID ) );
            }
        }

        private void ReadUserLevels( PremisysDataContext db )
        {
            var results = db.ID_CardUserLevelBelong( CardNumber );
            UserLevels = new short[7];
            UserLevelValue = new short[7];

            // Rows fill slots 0, 1, 2 and so on in the order the procedure returns them. The
            // arrays hold seven slots, so at most seven rows may come back, and any slot left
            // unfilled stays 0.
            var counter = 0;
            foreach( ID_CardUserLevelBelongResult row in results )
            {
                UserLevels[counter] = row.UserLevel_ID;
                UserLevelValue[counter] = row.UserLevelValue;
                ++counter;
            }
        }

        /// <summary>
        /// Writes the NDE/Engage fields onto the Cards row with the same holder id and number. If
        /// no row matches, SubmitChanges runs with nothing to save.
        /// </summary>
        private void UpdateAdditionalCardFields()
        {
            using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var card = ctx.Cards.FirstOrDefault(s => s.CardHolder_ID == CardHolderID && s.Card_Number == CardNumber);
                if (card != null)
                {
                    card.NdeFunction = (short)NdeCardFunction;
                    card.SiteCode = SiteCode;
                    card.NdeCardFormat = (short)NdeCardFormat;
                    card.CheckInExempt = CheckInExempt;
                    card.EngageIssueCode = EngageIssueCode;
                }

                ctx.SubmitChanges();
            }
        }
        
        /// <summary>
        /// Calls ClearAccessGroups on the stored card, then AddAccessGroup for each id in
        /// AccessGroups, in list order.
        /// </summary>
        private void WriteAccessGroups()
        {
            TelmeVan.Premisys.Card card = TelmeVan.Premisys.Card.Read(CardNumber);
            card.ClearAccessGroups();

            foreach (AccessGroupGlobal accGrp in AccessGroups)
            {
                card.AddAccessGroup(accGrp.AccessGroupID);
            }
        }

        /// <summary>
        /// Clears the card's user-level rows with ID_CardUserLevelClear, then calls
        /// ID_CardUserLevelCreate once per slot, zero slots included. SlotNumber is one higher than
        /// the array index, so index 0 is slot 1 and index 6 is slot 7.
        /// </summary>
        private void WriteUserLevels()
        {
            try
            {
                using ( var connection = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ))
                {
                    var command = new SqlCommand( "ID_CardUserLevelClear", connection ) { CommandType = CommandType.StoredProcedure };
                    var commandCreate = new SqlCommand( "ID_CardUserLevelCreate", connection ) { CommandType = CommandType.StoredProcedure };

                    var cardNumber = new SqlParameter( "@CardNumber", SqlDbType.BigInt ) { Value = CardNumber };
                    command.Parameters.Add( cardNumber );

                    connection.Open();
                    command.ExecuteNonQuery();

                    for( var counter = 0; counter < UserLevels.Length; counter++ )
                    {
                        // Parameters are cleared and rebuilt on each pass because the same command
                        // object is reused for every slot.
                        commandCreate.Parameters.Clear();

                        var cardNumber1 = new SqlParameter( "@CardNumber", SqlDbType.BigInt ) { Value = CardNumber };
                        commandCreate.Parameters.Add( cardNumber1 );

                        var levelID = new SqlParameter( "@UserLevelID", SqlDbType.SmallInt ) { Value = UserLevels[counter] };
                        commandCreate.Parameters.Add( levelID );

                        var slotNumber = new SqlParameter( "@SlotNumber", SqlDbType.SmallInt ) { Value = counter + 1 };
                        commandCreate.Parameters.Add( slotNumber );

                        var levelValue = new SqlParameter( "@UserLevelValue", SqlDbType.SmallInt ) { Value = UserLevelValue[counter] };
                        commandCreate.Parameters.Add( levelValue );

                        commandCreate.ExecuteNonQuery( );
                    }
                }                
            }
            catch( Exception e )
            {
                if( AppContext.One.ExHandler.Handle( e ) )
                    throw;
            }
        }

        /// <summary>
        /// Callback for SendCommandsGetResultsAsync. It ends the asynchronous call to get the
        /// manager and, on failure, logs each failed card create or delete with its panel number
        /// and removes it from the failed queue by card number. Exceptions are passed to the
        /// handler and never rethrown.
        /// </summary>
        [Localizable( false )]
        private static void HandleCommandResult( IAsyncResult cmdResult )
        {
            try
            {
                var state = (MercuryCmdManagerAsyncState) cmdResult.AsyncState;
                MercuryCmdManager manager = state.EndInvoke( cmdResult );

                if ( !manager.Success )
                {
                    // Now figure out if the failure is a time out or a success
                    while( !manager.HasFailures ) {}

                    // Grab the list of the card to find out netid
                    Trace.WriteLine("Command Failure count " + manager.CmdFailures.Count().ToString());

                    // give the appearance that this is open ended but is dependent on number of cards
                    foreach( MercuryCmd command in CommandManager.CmdFailures )
                    {
                        // grab the failed cards toss the command
                        // diagnose the failures PER card
                        if ( command.Command is MERC_CMD_CARD_CREATE )
                        {
                            var card = (MERC_CMD_CARD_CREATE)( command.Command );

                            AppContext.One.Logger.Log( "Unable to send card to panel " + card.scp_number );

                            // Remove queue
                            manager.RemoveCardCommandFromFailedQueue( card.card_number, command );
                        }
                        else if ( command.Command is MERC_CMD_CARD_DELETE )
                        {
                            var card = (MERC_CMD_CARD_DELETE)(command.Command);

                            AppContext.One.Logger.Log( "Unable to delete card from panel " + card.SCPNumber );

                            // Remove queue
                            manager.RemoveCardCommandFromFailedQueue( card.CardNumber, command );
                        }
                    }
                }
            }
            catch( Exception e )
            {
                AppContext.One.ExHandler.Handle( e );
            }
        }

        /// <summary>
        /// When the manager reports failure, throws with Constant.CmdFailed as the message, adding
        /// the async state's error message on a new line when there is one. Does nothing on
        /// success.
        /// </summary>
        protected virtual void DetermineCommandSuccess( MercuryCmdManager manager, MercuryCmdManagerAsyncState state )
        {
            if( !manager.Success )
            {
                var msg = Constant.CmdFailed;

                if( state.Error != null )
                    msg += "\n" + state.Error.Message;

                throw new Exception( msg );
            }
        }

        /// <summary>
        /// Replaces all stored ACR assignments for the card with the current list, keyed by the
        /// number of the card loaded from the database.
        /// </summary>
        private void WriteCardAcrAssignments()
        {
            var card = TelmeVan.Premisys.Card.Read(CardNumber);

            using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                ctx.CardAcrAssignments.DeleteAllOnSubmit(ctx.CardAcrAssignments.Where(s => s.Card_Number == card.Card_Number));
                // Submitting the delete first commits it before any insert is queued, so rows for
                // the same node are gone before they are added again.
                ctx.SubmitChanges();
                // A null list leaves the card with no assignments after the delete.
                if (AcrAssignments != null)
                {
                    ctx.CardAcrAssignments.InsertAllOnSubmit(AcrAssignments.Select(s => new TelmeVan.Premisys.CardAcrAssignment
                        {
                            Card_Number = card.Card_Number,
                            Node_ID = s.NodeId,
                            Namespace_ID = s.NamespaceId
                        }));
                    ctx.SubmitChanges();
                }
            }
        }

        private void ReadCardAcrAssignments(PremisysDataContext db, long cardNumber)
        {
           // Joins each stored assignment to its node on both namespace and node id to get the ACR
           // name. An assignment with no matching node is left out of the list.
           var results = from c in db.CardAcrAssignments
                         from n in db.Nodes
                         where
                            c.Namespace_ID == n.NameSpace_ID &&
                            c.Node_ID == n.Node_ID &&
                            c.Card_Number == cardNumber
                         select new CardAcrAssignment()
                         {
                             NamespaceId = n.NameSpace_ID,
                             NodeId = n.Node_ID,
                             AcrName = n.Name
                         };

            AcrAssignments = results.ToList();
        }

        /// <summary>
        /// Brings the stored credential commands for this card into line with Commands. Every
        /// in-memory command is stamped with the current card number and holder. Stored commands
        /// whose id is no longer in the list are deleted, commands with id 0 are journaled and
        /// inserted, and existing ones are copied onto their stored rows. Then every stored command
        /// and blocked credential assigned to this card number takes the current format, site code
        /// and issue code.
        /// </summary>
        private void UpdateCredentialCommands()
        {
            foreach(var command in Commands)
            {
                command.CredentialNumber = CardNumber;

                // Only Engage card-assignment commands point their assignment at this card and
                // take its format, site code and issue code; other commands keep their assignment
                // fields.
                if (command.Command == (int) AccessCommand.EngageCardAssignment)
                {
                    command.CredentialAssignment = CardNumber;
                    command.AssignmentFormat = (short)NdeCardFormat;
                    command.AssignmentSiteCode = SiteCode;
                    command.AssignmentIssueCode = EngageIssueCode;
                }
                command.CardHolder_ID = CardHolderID;
            }

            using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var existingCommands = ctx.CredentialCommands
                    .Where(x => x.CredentialNumber == CardNumber);
                // Stored commands with this credential number whose id is not in Commands are
                // removed, so an empty Commands list removes all of them.
                var removedCommands = existingCommands
                    .Where(x => !(Commands.Select(y => y.CommandId).Contains(x.CommandId)));
                ctx.CredentialCommands.DeleteAllOnSubmit(removedCommands);

                // Commands with CommandId 0 are treated as not yet stored, and each is journaled
                // under the current user before it is inserted.
                var newCmds = Commands.Where(x => x.CommandId == 0).ToList();
                foreach (var cmd in newCmds)
                {
                    CardJournalHandler.JournalCredentialCommand(AppContext.One.Settings.Username, null, cmd, null);
                }

                ctx.CredentialCommands.InsertAllOnSubmit(newCmds);

                // Commands loaded by Read are detached, so their stored rows take the new values here.
                foreach (var cmd in Commands.Where(x => x.CommandId != 0))
                {
                    // A command whose stored row no longer exists is skipped rather than
                    // re-created.
                    var stored = ctx.CredentialCommands.FirstOrDefault(x => x.CommandId == cmd.CommandId);
                    if (stored == null)
                        continue;
                    stored.CredentialNumber = cmd.CredentialNumber;
                    stored.CredentialAssignment = cmd.CredentialAssignment;
                    stored.AssignmentFormat = cmd.AssignmentFormat;
                    stored.AssignmentSiteCode = cmd.AssignmentSiteCode;
                    stored.AssignmentIssueCode = cmd.AssignmentIssueCode;
                    stored.CardHolder_ID = cmd.CardHolder_ID;
                }

                // Update all other commands with formatting information (if needed)
                var otherCmds = ctx.CredentialCommands.Where(x => x.CredentialAssignment == CardNumber);
                // Matches stored commands of any credential number whose CredentialAssignment
                // equals this card's number.
                foreach (var cmd in otherCmds)
                {
                    cmd.AssignmentFormat = (short)NdeCardFormat;
                    cmd.AssignmentSiteCode = SiteCode;
                    cmd.AssignmentIssueCode = EngageIssueCode;
                }
                // update blocked cards as well
                var blockedCmds = ctx.BlockedCredentials.Where(x => x.CredentialAssignment == CardNumber);
                foreach (var blkCmd in blockedCmds)
                {
                    blkCmd.AssignmentFormat = (short)NdeCardFormat;
                    blkCmd.AssignmentSiteCode = SiteCode;
                    blkCmd.AssignmentIssueCode = EngageIssueCode;
                }

                // One SubmitChanges commits the deletes, inserts and all field changes together.
                ctx.SubmitChanges();
            }
        }
        #endregion
    }
}
