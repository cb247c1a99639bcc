/*
 * Defines plain row classes that LINQ to SQL fills from database result rows about cards, card
 * databases, card data formats, card designs and card formats. Each class has a public
 * parameterless constructor, so the mapper can create one instance per row. Each [Column]
 * attribute names a private field in Storage, so values read from the database go straight into
 * that field and bypass the property setter. No Name is given in any attribute, so each property
 * binds to the result column that has the same name, and renaming a property changes which column
 * it reads. The classes share no state and need no call order: callers read the properties after
 * loading and may overwrite them freely.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;


    /// <summary>
    /// One row pairing a card number with an access level ID, a name, an SCP_ID and an
    /// access-levels-per-card count. All columns except Name are NOT NULL and held as value types,
    /// so Name is the only member that can come back null.
    /// </summary>
    public class ID_CardAccessGroupRetrieveValidationInfoResult
    {
        /// <summary>
        /// Held as long because the column is BigInt, so card numbers above int's limit of
        /// 2,147,483,647 still fit without overflow.
        /// </summary>
        private long _Card_Number;
        private short _AccessLvl_ID;
        private string _Name;
        private short _SCP_ID;
        private short _AccessLevelsPerCard;

        /// <summary>
        /// The constructor sets nothing, so every field starts at 0 or null until the mapper fills
        /// it. A row built by hand with new therefore has Card_Number 0 and Name null, not any
        /// database default.
        /// </summary>
        public ID_CardAccessGroupRetrieveValidationInfoResult()
        {
        }

        /// <summary>
        /// Storage = "_Card_Number" makes LINQ to SQL write the field directly while loading rows,
        /// so logic added to this setter would run only on assignments made in code.
        /// </summary>
        [Column(Storage = "_Card_Number", DbType = "BigInt NOT NULL")]
        public long Card_Number
        {
            get
            {
                return this._Card_Number;
            }
            set
            {
                // The inequality check only skips rewriting an equal value. No change event is
                // raised, so the outcome is the same as a plain assignment.
                if ((this._Card_Number != value))
                {
                    this._Card_Number = value;
                }
            }
        }

        /// <summary>
        /// SmallInt maps to short, so level IDs range from -32768 to 32767.
        /// </summary>
        [Column(Storage = "_AccessLvl_ID", DbType = "SmallInt NOT NULL")]
        public short AccessLvl_ID
        {
            get
            {
                return this._AccessLvl_ID;
            }
            set
            {
                if ((this._AccessLvl_ID != value))
                {
                    this._AccessLvl_ID = value;
                }
            }
        }

        /// <summary>
        /// There is no NOT NULL, and the member is a string, so a null column value arrives as
        /// null. The setter does not enforce the 255-character limit in DbType, so a longer string
        /// set in code is kept whole.
        /// </summary>
        [Column(Storage = "_Name", DbType = "NVarChar(255)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                // For strings, != compares contents rather than references, so assigning an equal
                // but separate string instance leaves the field as it was.
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }

        /// <summary>
        /// Here SCP_ID is a NOT NULL short, so this class cannot represent a missing SCP_ID.
        /// ID_CardFormatDeleteResult holds the same name as a nullable short.
        /// </summary>
        [Column(Storage = "_SCP_ID", DbType = "SmallInt NOT NULL")]
        public short SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        /// <summary>
        /// The same column name and type appear in ID_CardDatabaseReadResult, so a value can be
        /// copied between the two classes without conversion.
        /// </summary>
        [Column(Storage = "_AccessLevelsPerCard", DbType = "SmallInt NOT NULL")]
        public short AccessLevelsPerCard
        {
            get
            {
                return this._AccessLevelsPerCard;
            }
            set
            {
                if ((this._AccessLevelsPerCard != value))
                {
                    this._AccessLevelsPerCard = value;
                }
            }
        }
    }

    /// <summary>
    /// One row of a card database lookup: a required int ID plus a name and a description, both of
    /// which may be null.
    /// </summary>
    public class ID_CardDatabaseLookupResult
    {

        /// <summary>
        /// This is an int, but ID_CardDatabaseReadResult holds CardDatabase_ID as a short. Moving
        /// an ID from this class to that one needs an explicit cast, and any value above 32767 will
        /// not fit there.
        /// </summary>
        private int _CardDatabase_ID;

        private string _Name;

        private string _Description;

        /// <summary>
        /// No initialization happens here, so the strings stay null and the ID stays 0 until the
        /// row is loaded or the properties are set.
        /// </summary>
        public ID_CardDatabaseLookupResult()
        {
        }

        /// <summary>
        /// Int NOT NULL maps to a non-nullable int, so a database NULL cannot be represented here.
        /// </summary>
        [Column(Storage = "_CardDatabase_ID", DbType = "Int NOT NULL")]
        public int CardDatabase_ID
        {
            get
            {
                return this._CardDatabase_ID;
            }
            set
            {
                if ((this._CardDatabase_ID != value))
                {
                    this._CardDatabase_ID = value;
                }
            }
        }

        /// <summary>
        /// Nullable NVarChar(255): the setter accepts null and any length.
        /// </summary>
        [Column(Storage = "_Name", DbType = "NVarChar(255)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }

        /// <summary>
        /// Same mapping rules as Name. Description is optional, and its length is not checked in
        /// code.
        /// </summary>
        [Column(Storage = "_Description", DbType = "NVarChar(255)")]
        public string Description
        {
            get
            {
                return this._Description;
            }
            set
            {
                if ((this._Description != value))
                {
                    this._Description = value;
                }
            }
        }
    }

    /// <summary>
    /// Settings row for one card database: an ID, a card count, and many SmallInt NOT NULL values
    /// held as short, with one nullable Bit at the end. The class places no range on the short
    /// values beyond the limits of short itself, so any meaning given to particular values belongs
    /// to the code that reads them.
    /// </summary>
    public class ID_CardDatabaseReadResult
    {

        /// <summary>
        /// A short here, unlike the int CardDatabase_ID in ID_CardDatabaseLookupResult, so IDs
        /// range from -32768 to 32767.
        /// </summary>
        private short _CardDatabase_ID;

        /// <summary>
        /// The only int among the counts, so it can hold values up to 2,147,483,647 where the short
        /// members stop at 32767.
        /// </summary>
        private int _NumberOfCards;

        private short _AccessLevelsPerCard;

        /// <summary>
        /// Stored as a short with no check, so zero or negative values pass through unchanged.
        /// </summary>
        private short _PinDigits;

        private short _StoreIssueCode;

        private short _StoreAntipassbackLoc;

        private short _StoreActivationDate;

        private short _StoreExpirationDate;

        private short _StoreVacationDate;

        private short _StoreUpgradeDate;

        /// <summary>
        /// Kept as stated. Like every other SmallInt NOT NULL member, it defaults to 0 on a
        /// hand-built instance.
        /// </summary>
        private short _NumberOfUserLevels;

        private short _StoreUseLimit;

        private short _SupportTimedAntipassback;

        private short _PrecisionAccessTimezones;

        private short _StoreAssetGroups;

        /// <summary>
        /// Only a raw short is held. No unit conversion happens in this class.
        /// </summary>
        private short _HostResponseTimeout;

        private short _MxmUserType;

        /// <summary>
        /// The only nullable member of this class, because its Bit column lacks NOT NULL. It has
        /// three states (true, false and null), so test it with == true or GetValueOrDefault()
        /// rather than using it directly as a condition.
        /// </summary>
        private bool? _UserDefined;

        /// <summary>
        /// Leaves every field at its default: 0 for the shorts and the int, null for UserDefined.
        /// </summary>
        public ID_CardDatabaseReadResult()
        {
        }

        /// <summary>
        /// Storage points at the field, so values loaded from the database skip this setter.
        /// </summary>
        [Column(Storage = "_CardDatabase_ID", DbType = "SmallInt NOT NULL")]
        public short CardDatabase_ID
        {
            get
            {
                return this._CardDatabase_ID;
            }
            set
            {
                if ((this._CardDatabase_ID != value))
                {
                    this._CardDatabase_ID = value;
                }
            }
        }

        /// <summary>
        /// Bound by name to a result column called NumberOfCards.
        /// </summary>
        [Column(Storage = "_NumberOfCards", DbType = "Int NOT NULL")]
        public int NumberOfCards
        {
            get
            {
                return this._NumberOfCards;
            }
            set
            {
                if ((this._NumberOfCards != value))
                {
                    this._NumberOfCards = value;
                }
            }
        }

        [Column(Storage = "_AccessLevelsPerCard", DbType = "SmallInt NOT NULL")]
        public short AccessLevelsPerCard
        {
            get
            {
                return this._AccessLevelsPerCard;
            }
            set
            {
                if ((this._AccessLevelsPerCard != value))
                {
                    this._AccessLevelsPerCard = value;
                }
            }
        }

        /// <summary>
        /// Maps the SmallInt NOT NULL column directly onto the short field.
        /// </summary>
        [Column(Storage = "_PinDigits", DbType = "SmallInt NOT NULL")]
        public short PinDigits
        {
            get
            {
                return this._PinDigits;
            }
            set
            {
                if ((this._PinDigits != value))
                {
                    this._PinDigits = value;
                }
            }
        }

        /// <summary>
        /// Like the other members from here through MxmUserType, this is a SmallInt NOT NULL column
        /// held as a short and bound by its own name.
        /// </summary>
        [Column(Storage = "_StoreIssueCode", DbType = "SmallInt NOT NULL")]
        public short StoreIssueCode
        {
            get
            {
                return this._StoreIssueCode;
            }
            set
            {
                if ((this._StoreIssueCode != value))
                {
                    this._StoreIssueCode = value;
                }
            }
        }

        [Column(Storage = "_StoreAntipassbackLoc", DbType = "SmallInt NOT NULL")]
        public short StoreAntipassbackLoc
        {
            get
            {
                return this._StoreAntipassbackLoc;
            }
            set
            {
                if ((this._StoreAntipassbackLoc != value))
                {
                    this._StoreAntipassbackLoc = value;
                }
            }
        }

        [Column(Storage = "_StoreActivationDate", DbType = "SmallInt NOT NULL")]
        public short StoreActivationDate
        {
            get
            {
                return this._StoreActivationDate;
            }
            set
            {
                if ((this._StoreActivationDate != value))
                {
                    this._StoreActivationDate = value;
                }
            }
        }

        [Column(Storage = "_StoreExpirationDate", DbType = "SmallInt NOT NULL")]
        public short StoreExpirationDate
        {
            get
            {
                return this._StoreExpirationDate;
            }
            set
            {
                if ((this._StoreExpirationDate != value))
                {
                    this._StoreExpirationDate = value;
                }
            }
        }

        [Column(Storage = "_StoreVacationDate", DbType = "SmallInt NOT NULL")]
        public short StoreVacationDate
        {
            get
            {
                return this._StoreVacationDate;
            }
            set
            {
                if ((this._StoreVacationDate != value))
                {
                    this._StoreVacationDate = value;
                }
            }
        }

        [Column(Storage = "_StoreUpgradeDate", DbType = "SmallInt NOT NULL")]
        public short StoreUpgradeDate
        {
            get
            {
                return this._StoreUpgradeDate;
            }
            set
            {
                if ((this._StoreUpgradeDate != value))
                {
                    this._StoreUpgradeDate = value;
                }
            }
        }

        [Column(Storage = "_NumberOfUserLevels", DbType = "SmallInt NOT NULL")]
        public short NumberOfUserLevels
        {
            get
            {
                return this._NumberOfUserLevels;
            }
            set
            {
                if ((this._NumberOfUserLevels != value))
                {
                    this._NumberOfUserLevels = value;
                }
            }
        }

        [Column(Storage = "_StoreUseLimit", DbType = "SmallInt NOT NULL")]
        public short StoreUseLimit
        {
            get
            {
                return this._StoreUseLimit;
            }
            set
            {
                if ((this._StoreUseLimit != value))
                {
                    this._StoreUseLimit = value;
                }
            }
        }

        /// <summary>
        /// Same pattern: direct field storage on load and a compare-then-assign setter when set in
        /// code.
        /// </summary>
        [Column(Storage = "_SupportTimedAntipassback", DbType = "SmallInt NOT NULL")]
        public short SupportTimedAntipassback
        {
            get
            {
                return this._SupportTimedAntipassback;
            }
            set
            {
                if ((this._SupportTimedAntipassback != value))
                {
                    this._SupportTimedAntipassback = value;
                }
            }
        }

        [Column(Storage = "_PrecisionAccessTimezones", DbType = "SmallInt NOT NULL")]
        public short PrecisionAccessTimezones
        {
            get
            {
                return this._PrecisionAccessTimezones;
            }
            set
            {
                if ((this._PrecisionAccessTimezones != value))
                {
                    this._PrecisionAccessTimezones = value;
                }
            }
        }

        [Column(Storage = "_StoreAssetGroups", DbType = "SmallInt NOT NULL")]
        public short StoreAssetGroups
        {
            get
            {
                return this._StoreAssetGroups;
            }
            set
            {
                if ((this._StoreAssetGroups != value))
                {
                    this._StoreAssetGroups = value;
                }
            }
        }

        [Column(Storage = "_HostResponseTimeout", DbType = "SmallInt NOT NULL")]
        public short HostResponseTimeout
        {
            get
            {
                return this._HostResponseTimeout;
            }
            set
            {
                if ((this._HostResponseTimeout != value))
                {
                    this._HostResponseTimeout = value;
                }
            }
        }

        /// <summary>
        /// Last of the required short columns. Renaming this property would break its binding to
        /// the column of the same name.
        /// </summary>
        [Column(Storage = "_MxmUserType", DbType = "SmallInt NOT NULL")]
        public short MxmUserType
        {
            get
            {
                return this._MxmUserType;
            }
            set
            {
                if ((this._MxmUserType != value))
                {
                    this._MxmUserType = value;
                }
            }
        }

        /// <summary>
        /// Bit without NOT NULL maps to bool?, so a database NULL is kept as null instead of
        /// becoming false.
        /// </summary>
        [Column(Storage = "_UserDefined", DbType = "Bit")]
        public bool? UserDefined
        {
            get
            {
                return this._UserDefined;
            }
            set
            {
                // This uses the lifted comparison for nullable types. For example, null != false
                // is true, so changing null to false assigns, while null to null skips the write.
                if ((this._UserDefined != value))
                {
                    this._UserDefined = value;
                }
            }
        }
    }

    /// <summary>
    /// One row describing a card data format: a required short flag plus a name and a description,
    /// both of which may be null.
    /// </summary>
    public class ID_CardDataFormatReadResult
    {

        /// <summary>
        /// SmallInt NOT NULL, so a flag value is always present after loading and defaults to 0
        /// when built by hand.
        /// </summary>
        private short _FormatFlag;

        private string _Name;

        private string _Description;

        public ID_CardDataFormatReadResult()
        {
        }

        [Column(Storage = "_FormatFlag", DbType = "SmallInt NOT NULL")]
        public short FormatFlag
        {
            get
            {
                return this._FormatFlag;
            }
            set
            {
                if ((this._FormatFlag != value))
                {
                    this._FormatFlag = value;
                }
            }
        }

        /// <summary>
        /// Declared as NVarChar(50), shorter than the 255 used for names elsewhere in this
        /// namespace. The setter still accepts any length.
        /// </summary>
        [Column(Storage = "_Name", DbType = "NVarChar(50)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }

        /// <summary>
        /// Declared as NVarChar(150). Like Name, it may be null and is not length-checked in code.
        /// </summary>
        [Column(Storage = "_Description", DbType = "NVarChar(150)")]
        public string Description
        {
            get
            {
                return this._Description;
            }
            set
            {
                if ((this._Description != value))
                {
                    this._Description = value;
                }
            }
        }
    }

    /// <summary>
    /// A single-column row. Its presence in a result carries a card design name.
    /// </summary>
    public class ID_CardDesignExistsResult
    {

        /// <summary>
        /// The only string field in this namespace whose column is declared NOT NULL.
        /// </summary>
        private string _Card_Name;

        public ID_CardDesignExistsResult()
        {
        }

        /// <summary>
        /// CanBeNull = false declares the column as never null to LINQ to SQL. The setter itself
        /// does not reject null when the property is assigned in code.
        /// </summary>
        [Column(Storage = "_Card_Name", DbType = "NVarChar(50) NOT NULL", CanBeNull = false)]
        public string Card_Name
        {
            get
            {
                return this._Card_Name;
            }
            set
            {
                if ((this._Card_Name != value))
                {
                    this._Card_Name = value;
                }
            }
        }
    }

    /// <summary>
    /// A row where all three IDs are nullable shorts, so any of them may be missing.
    /// ID_CardFormatLookupResult holds the same three names as required shorts, so copying from
    /// here needs .Value, which throws InvalidOperationException when null, or a fallback such as
    /// ?? 0.
    /// </summary>
    public class ID_CardFormatDeleteResult
    {
        private short? _SCP_ID;
        private short? _Mercury_Index;
        private short? _DB_ID;

        /// <summary>
        /// All three fields start as null, not 0, because they are nullable.
        /// </summary>
        public ID_CardFormatDeleteResult()
        {
        }

        /// <summary>
        /// SmallInt without NOT NULL maps to short?, so a NULL column value is kept as null.
        /// </summary>
        [Column(Storage = "_SCP_ID", DbType = "SmallInt")]
        public short? SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                // With the lifted inequality, null compared with a number counts as different and
                // is assigned, while null compared with null skips the write.
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        /// <summary>
        /// Bound by name to a result column called Mercury_Index. It may be null.
        /// </summary>
        [Column(Storage = "_Mercury_Index", DbType = "SmallInt")]
        public short? Mercury_Index
        {
            get
            {
                return this._Mercury_Index;
            }
            set
            {
                if ((this._Mercury_Index != value))
                {
                    this._Mercury_Index = value;
                }
            }
        }

        /// <summary>
        /// Nullable like the other two. A caller must check HasValue before using it as a short.
        /// </summary>
        [Column(Storage = "_DB_ID", DbType = "SmallInt")]
        public short? DB_ID
        {
            get
            {
                return this._DB_ID;
            }
            set
            {
                if ((this._DB_ID != value))
                {
                    this._DB_ID = value;
                }
            }
        }
    }

    /// <summary>
    /// One row of a card format lookup: three required short IDs, a name and a description that may
    /// be null, and a required active flag.
    /// </summary>
    public class ID_CardFormatLookupResult
    {
        private short _SCP_ID;
        private short _Mercury_Index;
        private short _DB_ID;
        private string _Name;
        private string _Description;
        /// <summary>
        /// Bit NOT NULL maps to a plain bool, so a hand-built instance reads as inactive (false)
        /// until set.
        /// </summary>
        private bool _Active;

        /// <summary>
        /// Shorts start at 0, strings at null, and Active at false until the row is loaded.
        /// </summary>
        public ID_CardFormatLookupResult()
        {
        }

        /// <summary>
        /// A required short, unlike the nullable SCP_ID in ID_CardFormatDeleteResult, so this class
        /// cannot represent a missing value.
        /// </summary>
        [Column(Storage = "_SCP_ID", DbType = "SmallInt NOT NULL")]
        public short SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        /// <summary>
        /// Bound by name to a result column called Mercury_Index and held as a non-nullable short.
        /// </summary>
        [Column(Storage = "_Mercury_Index", DbType = "SmallInt NOT NULL")]
        public short Mercury_Index
        {
            get
            {
                return this._Mercury_Index;
            }
            set
            {
                if ((this._Mercury_Index != value))
                {
                    this._Mercury_Index = value;
                }
            }
        }

        [Column(Storage = "_DB_ID", DbType = "SmallInt NOT NULL")]
        public short DB_ID
        {
            get
            {
                return this._DB_ID;
            }
            set
            {
                if ((this._DB_ID != value))
                {
                    this._DB_ID = value;
                }
            }
        }

        /// <summary>
        /// May be null, and its 255-character limit is not enforced in code.
        /// </summary>
        [Column(Storage = "_Name", DbType = "NVarChar(255)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }

        [Column(Storage = "_Description", DbType = "NVarChar(255)")]
        public string Description
        {
            get
            {
                return this._Description;
            }
            set
            {
                if ((this._Description != value))
                {
                    this._Description = value;
                }
            }
        }

        /// <summary>
        /// Storage makes loaded values bypass this setter. In code, the check skips only
        /// assignments of the same bool value.
        /// </summary>
        [Column(Storage = "_Active", DbType = "Bit NOT NULL")]
        public bool Active
        {
            get
            {
                return this._Active;
            }
            set
            {
                if ((this._Active != value))
                {
                    this._Active = value;
                }
            }
        }
    }

    /// <summary>
    /// A card format row with a required short ID and a required active flag. Every other member is
    /// nullable: two ints, Function_ID and twelve short values named Value8 through Value19, each
    /// bound to the result column of the same name.
    /// </summary>
    public class ID_CardFormatReadResult
    {

        private short _CardFormat_ID;

        /// <summary>
        /// The Int column lacks NOT NULL, so this is int?, and a missing facility code stays null
        /// rather than 0.
        /// </summary>
        private int? _FacilityCode;

        /// <summary>
        /// Nullable like FacilityCode. Use GetValueOrDefault() or check HasValue before doing
        /// arithmetic with it.
        /// </summary>
        private int? _CardholderIDOffset;

        /// <summary>
        /// SmallInt without NOT NULL, so it is held as short? and may be null.
        /// </summary>
        private short? _Function_ID;

        private short? _Value8;

        private short? _Value9;

        private short? _Value10;

        private short? _Value11;

        private short? _Value12;

        private short? _Value13;

        private short? _Value14;

        private short? _Value15;

        private short? _Value16;

        private short? _Value17;

        private short? _Value18;

        private short? _Value19;

        private bool _Active;

        /// <summary>
        /// All the nullable fields start as null. CardFormat_ID starts at 0 and Active at false.
        /// </summary>
        public ID_CardFormatReadResult()
        {
        }

        /// <summary>
        /// The only required short in this class. A database NULL cannot be represented here.
        /// </summary>
        [Column(Storage = "_CardFormat_ID", DbType = "SmallInt NOT NULL")]
        public short CardFormat_ID
        {
            get
            {
                return this._CardFormat_ID;
            }
            set
            {
                if ((this._CardFormat_ID != value))
                {
                    this._CardFormat_ID = value;
                }
            }
        }

        [Column(Storage = "_FacilityCode", DbType = "Int")]
        public int? FacilityCode
        {
            get
            {
                return this._FacilityCode;
            }
            set
            {
                if ((this._FacilityCode != value))
                {
                    this._FacilityCode = value;
                }
            }
        }

        [Column(Storage = "_CardholderIDOffset", DbType = "Int")]
        public int? CardholderIDOffset
        {
            get
            {
                return this._CardholderIDOffset;
            }
            set
            {
                if ((this._CardholderIDOffset != value))
                {
                    this._CardholderIDOffset = value;
                }
            }
        }

        [Column(Storage = "_Function_ID", DbType = "SmallInt")]
        public short? Function_ID
        {
            get
            {
                return this._Function_ID;
            }
            set
            {
                if ((this._Function_ID != value))
                {
                    this._Function_ID = value;
                }
            }
        }

        /// <summary>
        /// Binds to a result column named Value8. This and the next eleven properties share one
        /// pattern: a nullable SmallInt stored as short? with a lifted compare-then-assign setter.
        /// </summary>
        [Column(Storage = "_Value8", DbType = "SmallInt")]
        public short? Value8
        {
            get
            {
                return this._Value8;
            }
            set
            {
                // With lifted !=, setting null over a stored number, or a number over null, both
                // count as changes and are assigned.
                if ((this._Value8 != value))
                {
                    this._Value8 = value;
                }
            }
        }

        [Column(Storage = "_Value9", DbType = "SmallInt")]
        public short? Value9
        {
            get
            {
                return this._Value9;
            }
            set
            {
                if ((this._Value9 != value))
                {
                    this._Value9 = value;
                }
            }
        }

        [Column(Storage = "_Value10", DbType = "SmallInt")]
        public short? Value10
        {
            get
            {
                return this._Value10;
            }
            set
            {
                if ((this._Value10 != value))
                {
                    this._Value10 = value;
                }
            }
        }

        [Column(Storage = "_Value11", DbType = "SmallInt")]
        public short? Value11
        {
            get
            {
                return this._Value11;
            }
            set
            {
                if ((this._Value11 != value))
                {
                    this._Value11 = value;
                }
            }
        }

        /// <summary>
        /// Same mapping as the other ValueN members. Each is independent, so one being null says
        /// nothing about the rest.
        /// </summary>
        [Column(Storage = "_Value12", DbType = "SmallInt")]
        public short? Value12
        {
            get
            {
                return this._Value12;
            }
            set
            {
                if ((this._Value12 != value))
                {
                    this._Value12 = value;
                }
            }
        }

        [Column(Storage = "_Value13", DbType = "SmallInt")]
        public short? Value13
        {
            get
            {
                return this._Value13;
            }
            set
            {
                if ((this._Value13 != value))
                {
                    this._Value13 = value;
                }
            }
        }

        [Column(Storage = "_Value14", DbType = "SmallInt")]
        public short? Value14
        {
            get
            {
                return this._Value14;
            }
            set
            {
                if ((this._Value14 != value))
                {
                    this._Value14 = value;
                }
            }
        }

        [Column(Storage = "_Value15", DbType = "SmallInt")]
        public short? Value15
        {
            get
            {
                return this._Value15;
            }
            set
            {
                if ((this._Value15 != value))
                {
                    this._Value15 = value;
                }
            }
        }

        [Column(Storage = "_Value16", DbType = "SmallInt")]
        public short? Value16
        {
            get
            {
                return this._Value16;
            }
            set
            {
                if ((this._Value16 != value))
                {
                    this._Value16 = value;
                }
            }
        }

        [Column(Storage = "_Value17", DbType = "SmallInt")]
        public short? Value17
        {
            get
            {
                return this._Value17;
            }
            set
            {
                if ((this._Value17 != value))
                {
                    this._Value17 = value;
                }
            }
        }

        [Column(Storage = "_Value18", DbType = "SmallInt")]
        public short? Value18
        {
            get
            {
                return this._Value18;
            }
            set
            {
                if ((this._Value18 != value))
                {
                    this._Value18 = value;
                }
            }
        }

        /// <summary>
        /// The last of the twelve ValueN members. Renaming any of them breaks its binding to the
        /// column of the same name.
        /// </summary>
        [Column(Storage = "_Value19", DbType = "SmallInt")]
        public short? Value19
        {
            get
            {
                return this._Value19;
            }
            set
            {
                if ((this._Value19 != value))
                {
                    this._Value19 = value;
                }
            }
        }

        /// <summary>
        /// Bit NOT NULL maps to a non-nullable bool, so a loaded row always has a definite active
        /// state, and a hand-built one starts as false.
        /// </summary>
        [Column(Storage = "_Active", DbType = "Bit NOT NULL")]
        public bool Active
        {
            get
            {
                return this._Active;
            }
            set
            {
                if ((this._Active != value))
                {
                    this._Active = value;
                }
            }
        }
    }
}
