/*
 * Represents one card database as an access business object whose settings live in private fields.
 * Those fields are loaded from and written to the system database through the
 * ID_CardDatabaseCreate, ID_CardDatabaseRead, ID_CardDatabaseUpdate and ID_CardDatabaseDelete
 * stored procedures, and each of those operations then calls the matching AccessBO base method.
 * The packed PinDigits value is kept in step with four 4-bit parts, so setting either the packed
 * value or any part rewrites the other side. The constructors differ in where the values come
 * from: a row read by ID, a create-if-absent read, or values passed in from the model. Failures in
 * the four database operations go through the application exception handler, which decides whether
 * they are rethrown.
 */
using TelmeVan.Access.BO;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using System;
using System.Data;
using System.Data.SqlClient;
using Constant = TelmeVan.Access.Common.Constant;

namespace TelmeVan.AccessUI
{

    /// <summary>
    /// All four persistence overrides open a new connection from
    /// AppContext.One.Settings.SystemDBConnStr on each call and identify the row by
    /// m_CardDatabase_ID, sent as a SmallInt parameter.
    /// </summary>
    public class CardDatabase : AccessBO
    {
        /// <summary>
        /// Packed PIN setting made of four 4-bit fields: bits 12-15 hold the duress PIN mode, bits
        /// 8-11 the duress PIN constant, bits 4-7 the card ID size and bits 0-3 the number of PIN
        /// digits. ParsePinDigits and GenPinDigits keep it in step with the four fields below.
        /// </summary>
        private int m_PinDigits;
        private int m_PinDigits_DuressPinMode;
        private int m_PinDigits_DuressPinConstant;
        private int m_PinDigits_CardIDSize;
        private int m_PinDigits_NumberOfPinDigits;
        /// <summary>
        /// Stays -1 until a constructor supplies an ID, and the single-ID constructor sets it back
        /// to -1 when no row was read.
        /// </summary>
        private int m_CardDatabase_ID = -1;
        /// <summary>
        /// Initial values such as 22000 cards and 32 access levels per card remain only while
        /// nothing overwrites them. The model constructor replaces every field, and so does Read
        /// when a row comes back.
        /// </summary>
        private int m_NumberOfCards = 22000;
        private int m_AccessLevelsPerCard = 32;
        private int m_StoreIssueCode;
        private int m_StoreAntipassbackLoc;
        private int m_StoreActivationDate = 2;
        private int m_StoreExpirationDate = 2;
        private int m_StoreVacationDate;
        private int m_StoreUpgradeDate;
        private int m_NumberOfUserLevels = 7;
        private int m_StoreUseLimit;
        private int m_SupportTimedAntipassback;
        private int m_PrecisionAccessTimezones;
        private int m_StoreAssetGroups;
        private int m_HostResponseTimeout = 5;
        private int m_MxmUserType;
        private int m_EncodedCardLength;
        private int m_AccessExceptionList;
        /// <summary>
        /// Sent as a Bit parameter, unlike the other settings, which are numeric.
        /// </summary>
        private bool m_UserDefined;

        /// <summary>
        /// Constructor for the CardDatabase business object.
        /// </summary>
        /// <param name="linkNode">entry node in the access tree</param>
        public CardDatabase(LinkNode linkNode)
            : base(linkNode)
        {
            // The base constructor has already run, so the ID from the tree node is in place
            // before Read looks up the matching row.
            m_CardDatabase_ID = linkNode.Id;
            Read();
        }

        /// <summary>
        /// Loads an existing card database by ID without a parent, then uses the timestamp check
        /// below to tell whether a row was found.
        /// </summary>
        public CardDatabase(int DB_ID)
            : base(DB_ID, null)
        {
            m_CardDatabase_ID = DB_ID;
            // Seeded with the default start time so the check after Read can see whether the stamp
            // changed.
            Modified_TimeStamp = Constant.DefaultStartTimeDateTime;

            Read();

            // Read calls base.Read only when ID_CardDatabaseRead returns a row, so if the stamp
            // still equals the default, the ID is set back to -1. That is also the value the field
            // starts with.
            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
                m_CardDatabase_ID = -1;
        }

        /// <summary>
        /// Constructor for CardDatabase being created.
        /// </summary>
        public CardDatabase(int DB_ID, object Parent)
            : base(DB_ID, Parent)
        {
            m_CardDatabase_ID = DB_ID;

            // At this point every field still holds its initializer value, for example 22000 cards
            // and 32 access levels per card.
            ReadCreateIfAbsent();
        }

        /// <summary>
        /// Constructor for CardDatabase being loaded from the model.
        /// </summary>
        public CardDatabase(int CardDatabase_ID, int NumberOfCards, int AccessLevelsPerCard, int PinDigits, int StoreIssueCode, int StoreAntipassbackLoc, int StoreActivationDate, int StoreExpirationDate, int StoreVacationDate, int StoreUpgradeDate, int NumberOfUserLevels, int StoreUseLimit, int SupportTimedAntipassback, int PrecisionAccessTimezones, int StoreAssetGroups, int HostResponseTimeout, int MxmUserType, bool UserDefined, int EncodedCardLength, int AccessExceptionList, object Parent)
            : base(CardDatabase_ID, Parent)
        {
            m_CardDatabase_ID = CardDatabase_ID;
            m_NumberOfCards = NumberOfCards;
            m_AccessLevelsPerCard = AccessLevelsPerCard;
            // Assigned through the property rather than the field, so ParsePinDigits also fills in
            // the duress mode, duress constant, card ID size and digit count parts.
            this.PinDigits = PinDigits;
            m_StoreIssueCode = StoreIssueCode;
            m_StoreAntipassbackLoc = StoreAntipassbackLoc;
            m_StoreActivationDate = StoreActivationDate;
            m_StoreExpirationDate = StoreExpirationDate;
            m_StoreVacationDate = StoreVacationDate;
            m_StoreUpgradeDate = StoreUpgradeDate;
            m_NumberOfUserLevels = NumberOfUserLevels;
            m_StoreUseLimit = StoreUseLimit;
            m_SupportTimedAntipassback = SupportTimedAntipassback;
            m_PrecisionAccessTimezones = PrecisionAccessTimezones;
            m_StoreAssetGroups = StoreAssetGroups;
            m_HostResponseTimeout = HostResponseTimeout;
            m_MxmUserType = MxmUserType;
            m_UserDefined = UserDefined;
            m_EncodedCardLength = EncodedCardLength;
            m_AccessExceptionList = AccessExceptionList;

            // Calls base.Read rather than this class's Read, so the values just passed in are not
            // replaced by a call to ID_CardDatabaseRead.
            base.Read();
        }

        #region Properties

        /// <summary>
        /// Has no setter; its value comes from the constructors and from the CardDatabase_ID column
        /// that Read loads.
        /// </summary>
        public int CardDatabase_ID
        {
            get { return m_CardDatabase_ID; }
        }

        /// <summary>
        /// Not range-checked here. It is the only setting sent to the stored procedures as Int
        /// rather than SmallInt.
        /// </summary>
        public int NumberOfCards
        {
            get { return m_NumberOfCards; }
            set
            {
                m_NumberOfCards = value;
            }
        }

        public int AccessLevelsPerCard
        {
            get { return m_AccessLevelsPerCard; }
            set { m_AccessLevelsPerCard = value; }
        }

        /// <summary>
        /// Setting the packed value splits it into its four parts. For example, 0x1234 gives mode
        /// 1, constant 2, card ID size 3 and 4 PIN digits.
        /// </summary>
        public int PinDigits
        {
            get { return m_PinDigits; }
            set
            {
                m_PinDigits = value;
                ParsePinDigits();
            }
        }

        /// <summary>
        /// Each part setter rebuilds m_PinDigits from all four parts, so PinDigits stays consistent
        /// after every single assignment.
        /// </summary>
        public int PinDigits_DuressPinMode
        {
            get { return m_PinDigits_DuressPinMode; }
            set
            {
                m_PinDigits_DuressPinMode = value;
                GenPinDigits();
            }
        }

        public int PinDigits_DuressPinConstant
        {
            get { return m_PinDigits_DuressPinConstant; }
            set
            {
                m_PinDigits_DuressPinConstant = value;
                GenPinDigits();
            }
        }
        public int PinDigits_CardIDSize
        {
            get { return m_PinDigits_CardIDSize; }
            set
            {
                m_PinDigits_CardIDSize = value;
                GenPinDigits();
            }
        }
        public int PinDigits_NumberOfPinDigits
        {
            get { return m_PinDigits_NumberOfPinDigits; }
            set
            {
                m_PinDigits_NumberOfPinDigits = value;
                GenPinDigits();
            }
        }

        public int StoreIssueCode
        {
            get { return m_StoreIssueCode; }
            set { m_StoreIssueCode = value; }
        }

        public int StoreAntipassbackLoc
        {
            get { return m_StoreAntipassbackLoc; }
            set { m_StoreAntipassbackLoc = value; }
        }

        public int StoreActivationDate
        {
            get { return m_StoreActivationDate; }
            set { m_StoreActivationDate = value; }
        }

        public int StoreExpirationDate
        {
            get { return m_StoreExpirationDate; }
            set { m_StoreExpirationDate = value; }
        }

        public int StoreVacationDate
        {
            get { return m_StoreVacationDate; }
            set { m_StoreVacationDate = value; }
        }

        public int StoreUpgradeDate
        {
            get { return m_StoreUpgradeDate; }
            set { m_StoreUpgradeDate = value; }
        }

        public int NumberOfUserLevels
        {
            get { return m_NumberOfUserLevels; }
            set { m_NumberOfUserLevels = value; }
        }

        public int StoreUseLimit
        {
            get { return m_StoreUseLimit; }
            set { m_StoreUseLimit = value; }
        }

        public int SupportTimedAntipassback
        {
            get { return m_SupportTimedAntipassback; }
            set { m_SupportTimedAntipassback = value; }
        }

        public int PrecisionAccessTimezones
        {
            get { return m_PrecisionAccessTimezones; }
            set { m_PrecisionAccessTimezones = value; }
        }

        public int StoreAssetGroups
        {
            get { return m_StoreAssetGroups; }
            set { m_StoreAssetGroups = value; }
        }

        public int HostResponseTimeout
        {
            get { return m_HostResponseTimeout; }
            set { m_HostResponseTimeout = value; }
        }

        public int MxmUserType
        {
            get { return m_MxmUserType; }
            set { m_MxmUserType = value; }
        }

        public int EncodedCardLength
        {
            get { return m_EncodedCardLength; }
            set { m_EncodedCardLength = value; }
        }

        public int AccessExceptionList
        {
            get { return m_AccessExceptionList; }
            set { m_AccessExceptionList = value; }
        }

        #endregion


        /// <summary>
        /// Packs the parts as mode*0x1000 + constant*0x100 + size*0x10 + count. For example, mode
        /// 1, constant 2, size 3 and count 4 give 4096+512+48+4 = 4660, which is 0x1234. The parts
        /// are not masked, so each must stay within 0..15 to read back unchanged. A count of 16,
        /// for instance, adds 1 to the card ID size and reads back as a count of 0.
        /// </summary>
        private void GenPinDigits()
        {
            m_PinDigits = Convert.ToInt32((m_PinDigits_DuressPinMode * 0x1000) + (m_PinDigits_DuressPinConstant * 0x100) + (m_PinDigits_CardIDSize * 0x10) + m_PinDigits_NumberOfPinDigits);
        }

        /// <summary>
        /// Reverses GenPinDigits by masking out each 4-bit field and shifting it down (0xc is 12).
        /// Only the low 16 bits reach the parts, while m_PinDigits itself keeps any higher bits.
        /// </summary>
        private void ParsePinDigits()
        {
            int lresult = m_PinDigits & 0xf000;
            m_PinDigits_DuressPinMode = lresult >> 0xc;
            lresult = m_PinDigits & 0x0f00;
            m_PinDigits_DuressPinConstant = lresult >> 8;
            lresult = m_PinDigits & 0x00f0;
            m_PinDigits_CardIDSize = lresult >> 4;
            m_PinDigits_NumberOfPinDigits = m_PinDigits & 0x000f;
        }

        /// <summary>
        /// Create a new Instance of this card database and insert it into the database.
        /// </summary>
        public override void Create()
        {
            try
            {
                // Set to false here, so the next GetPropertiesDialog call passes false once; that
                // method then sets it back to true.
                isEditMode = false;
                String prefixName;

                using (SqlConnection Conn = new SqlConnection(
                    AppContext.One.Settings.SystemDBConnStr))
                {
                    // The parameters are built in the same order and with the same SQL types as in
                    // Update, so a new setting has to be added to both lists.
                    SqlCommand Cmd = new SqlCommand("ID_CardDatabaseCreate", Conn);
                    Cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter Parameter = new SqlParameter("@CardDatabase_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_CardDatabase_ID);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@NumberOfCards", SqlDbType.Int);
                    SqlParamHelper.SetInt(Parameter, m_NumberOfCards);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@AccessLevelsPerCard", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_AccessLevelsPerCard);
                    Cmd.Parameters.Add(Parameter);

                    // The packed value is stored rather than its four parts; Read rebuilds the
                    // parts from this column.
                    Parameter = new SqlParameter("@PinDigits", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_PinDigits);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreIssueCode", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreIssueCode);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreAntipassbackLoc", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreAntipassbackLoc);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreActivationDate", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreActivationDate);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreExpirationDate", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreExpirationDate);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreVacationDate", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreVacationDate);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreUpgradeDate", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreUpgradeDate);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@NumberOfUserLevels", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_NumberOfUserLevels);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreUseLimit", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreUseLimit);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@SupportTimedAntipassback", SqlDbType.SmallInt);
                    Parameter.Value = m_SupportTimedAntipassback;
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@PrecisionAccessTimezones", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_PrecisionAccessTimezones);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreAssetGroups", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreAssetGroups);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@HostResponseTimeout", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_HostResponseTimeout);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@MxmUserType", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_MxmUserType);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@UserDefined", SqlDbType.Bit);
                    SqlParamHelper.SetBool(Parameter, m_UserDefined);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@EncodedCardLength", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_EncodedCardLength);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@AccessExceptionList", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_AccessExceptionList);
                    Cmd.Parameters.Add(Parameter);

                    // The connection is opened only after all parameters are built, and the using
                    // block closes it even if ExecuteNonQuery throws.
                    Conn.Open();
                    Cmd.ExecuteNonQuery();
                }

                // Parent must be an AccessBOCollection. Any other type throws InvalidCastException
                // at this point, after the row is already inserted, and the general catch below
                // wraps that exception.
                prefixName = ((AccessBOCollection)Parent).ChildName;
                // For example, a ChildName of "Card Database" with ID 5 gives the name "Card
                // Database(ID: 5)".
                Name = prefixName + "(ID: " + (m_CardDatabase_ID.ToString()) + ")";
                Description = Constant.Description + prefixName;

                // Runs after the stored procedure has inserted the row and after Name and
                // Description have been set, so both are already filled in when the base create
                // starts.
                base.Create();

                // Attaches the new object under the parent collection's link node in the data
                // tree.
                base.AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Data, false);
            }
            catch (CreateDataException e)
            {
                // Give the Exceptino Handler a shot at this exception.
                // EH will rethrow the exception if it decides not to handle it.
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                // Any other exception is traced, wrapped in a CreateDataException that carries
                // this type's name, and thrown only if the handler returns true. Otherwise Create
                // returns normally and the caller sees no error.
                e.WriteToTrace();
                CreateDataException ne = new CreateDataException(e, Constant.ExceptionFailAccessBoCreate, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(ne))
                    throw ne;
            }
        }

        /// <summary>
        /// Read this card database from the database and initialize local Instance Fields
        /// variables with the information retrieved.
        /// </summary>
        public override void Read()
        {
            // Reads at most one row. If none comes back, every field keeps its current value and
            // base.Read is not called.
            try
            {
                using (SqlConnection Conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand Cmd = new SqlCommand("ID_CardDatabaseRead", Conn);
                    Cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter Parameter = new SqlParameter("@CardDatabase_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_CardDatabase_ID);
                    Cmd.Parameters.Add(Parameter);

                    Conn.Open();

                    using (SqlDataReader Rdr = Cmd.ExecuteReader())
                    {
                        if (Rdr.Read())
                        {
                            // The ID is overwritten with the stored value. NumberOfCards is read
                            // with GetInt; the other numeric columns are read with GetShort and
                            // stored in int fields.
                            m_CardDatabase_ID = SqlParamHelper.GetInt(Rdr["CardDatabase_ID"]);
                            m_NumberOfCards = SqlParamHelper.GetInt(Rdr["NumberOfCards"]);
                            m_AccessLevelsPerCard = SqlParamHelper.GetShort(Rdr["AccessLevelsPerCard"]);
                            // Goes through the property so the four PIN parts are parsed from the
                            // stored value.
                            PinDigits = SqlParamHelper.GetShort(Rdr["PinDigits"]);
                            m_StoreIssueCode = SqlParamHelper.GetShort(Rdr["StoreIssueCode"]);
                            m_StoreAntipassbackLoc = SqlParamHelper.GetShort(Rdr["StoreAntipassbackLoc"]);
                            m_StoreActivationDate = SqlParamHelper.GetShort(Rdr["StoreActivationDate"]);
                            m_StoreExpirationDate = SqlParamHelper.GetShort(Rdr["StoreExpirationDate"]);
                            m_StoreVacationDate = SqlParamHelper.GetShort(Rdr["StoreVacationDate"]);
                            m_StoreUpgradeDate = SqlParamHelper.GetShort(Rdr["StoreUpgradeDate"]);
                            m_NumberOfUserLevels = SqlParamHelper.GetShort(Rdr["NumberOfUserLevels"]);
                            m_StoreUseLimit = SqlParamHelper.GetShort(Rdr["StoreUseLimit"]);
                            m_SupportTimedAntipassback = SqlParamHelper.GetShort(Rdr["SupportTimedAntipassback"]);
                            m_PrecisionAccessTimezones = SqlParamHelper.GetShort(Rdr["PrecisionAccessTimezones"]);
                            m_StoreAssetGroups = SqlParamHelper.GetShort(Rdr["StoreAssetGroups"]);
                            m_HostResponseTimeout = SqlParamHelper.GetShort(Rdr["HostResponseTimeout"]);
                            m_MxmUserType = SqlParamHelper.GetShort(Rdr["MxmUserType"]);
                            m_UserDefined = SqlParamHelper.GetBool(Rdr["UserDefined"], false);
                            m_EncodedCardLength = SqlParamHelper.GetShort(Rdr["EncodedCardLength"]);
                            m_AccessExceptionList = SqlParamHelper.GetShort(Rdr["AccessExceptionList"]);

                            // Base read runs only inside the row branch, which is what the
                            // single-ID constructor's timestamp check relies on.
                            base.Read();
                        }
                    }
                }
            }
            catch (ReadDataException e)
            {
                // Give the Exceptino Handler a shot at this exception.
                // EH will rethrow the exception if it dosn't decide to handle it.
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                // Other exceptions become a ReadDataException. If the handler does not rethrow it,
                // the fields keep whatever was assigned before the failure.
                e.WriteToTrace();
                ReadDataException ne = new ReadDataException(e, Constant.ExceptionFailAccessBoRead, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(ne))
                    throw ne;
            }
        }

        /// <summary>
        /// Update the row for this card database in the database.
        /// </summary>
        public override void Update()
        {
            // Sends every setting to ID_CardDatabaseUpdate, with the ID as the key, and then calls
            // base.Update. If the stored procedure throws, base.Update is skipped.
            try
            {
                using (SqlConnection Conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand Cmd = new SqlCommand("ID_CardDatabaseUpdate", Conn);
                    Cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter Parameter = new SqlParameter("@CardDatabase_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_CardDatabase_ID);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@NumberOfCards", SqlDbType.Int);
                    SqlParamHelper.SetInt(Parameter, m_NumberOfCards);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@AccessLevelsPerCard", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_AccessLevelsPerCard);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@PinDigits", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_PinDigits);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreIssueCode", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreIssueCode);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreAntipassbackLoc", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreAntipassbackLoc);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreActivationDate", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreActivationDate);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreExpirationDate", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreExpirationDate);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreVacationDate", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreVacationDate);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreUpgradeDate", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreUpgradeDate);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@NumberOfUserLevels", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_NumberOfUserLevels);
                    Cmd.Parameters.Add(Parameter);

                    // Declared as SmallInt, the same as in Create.
                    Parameter = new SqlParameter("@StoreUseLimit", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreUseLimit);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@SupportTimedAntipassback", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_SupportTimedAntipassback);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@PrecisionAccessTimezones", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_PrecisionAccessTimezones);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@StoreAssetGroups", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_StoreAssetGroups);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@HostResponseTimeout", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_HostResponseTimeout);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@MxmUserType", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_MxmUserType);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@UserDefined", SqlDbType.Bit);
                    SqlParamHelper.SetBool(Parameter, m_UserDefined);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@EncodedCardLength", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_EncodedCardLength);
                    Cmd.Parameters.Add(Parameter);

                    Parameter = new SqlParameter("@AccessExceptionList", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_AccessExceptionList);
                    Cmd.Parameters.Add(Parameter);

                    Conn.Open();
                    Cmd.ExecuteNonQuery();
                }

                base.Update();
            }
            catch (UpdateDataException e)
            {
                // Give the Exceptino Handler a shot at this exception.
                // EH will rethrow the exception if it dosn't decide to handle it.
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                // Wrapped as an UpdateDataException. When the handler does not rethrow it, Update
                // returns normally even though the row was not updated.
                e.WriteToTrace();
                UpdateDataException ne = new UpdateDataException(e, Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(ne))
                    throw ne;
            }
        }

        /// <summary>
        /// Removes this database's row from the database.
        /// </summary>
        public override void Delete()
        {
            // Only the ID is sent. The base delete runs after the row is removed and is skipped
            // entirely if the stored procedure throws.
            try
            {
                using (SqlConnection Conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand Cmd = new SqlCommand("ID_CardDatabaseDelete", Conn);
                    Cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter Parameter = new SqlParameter("@CardDatabase_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(Parameter, m_CardDatabase_ID);
                    Cmd.Parameters.Add(Parameter);

                    Conn.Open();
                    Cmd.ExecuteNonQuery();
                }

                base.Delete();
            }
            catch (DeleteDataException e)
            {
                // Give the Exceptino Handler a shot at this exception.
                // EH will rethrow the exception if it dosn't decide to handle it.
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
            catch (Exception e)
            {
                // Handled the same way as in Create: the exception is traced, wrapped, and thrown
                // only when the handler returns true.
                e.WriteToTrace();
                DeleteDataException ne = new DeleteDataException(e, Constant.ExceptionFailAccessBoDelete, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(ne))
                    throw ne;
            }
        }

        /// <summary>
        /// True for every dialog except the first one opened after Create, which clears it.
        /// </summary>
        private bool isEditMode = true;
        /// <summary>
        /// Initialize the properties dialog
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            // The current mode is passed before it is reset, so a Create followed by two dialog
            // calls gives false and then true.
            CardDatabaseProperties PropertyInstance = new CardDatabaseProperties(this, isEditMode);
            isEditMode = true;
            return PropertyInstance;
        }
    }
}
