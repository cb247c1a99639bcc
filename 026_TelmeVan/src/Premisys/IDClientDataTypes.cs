/*
 * Row classes that receive query results through LINQ to SQL, one instance per returned row, each
 * class matching one result shape. On every property, a ColumnAttribute names a private field in
 * Storage. LINQ to SQL creates the object through the empty constructor and writes each fetched
 * value straight into that field; callers then read the public properties. Nothing here runs a
 * query or shares state between classes, so the types only carry values from the database to
 * whatever consumes the rows. SCP_ID and ComputerName appear in most shapes, but their nullability
 * differs from class to class.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System.Linq.Expressions;
    using System;

    /// <summary>
    /// One result row whose first eight columns are declared SmallInt NOT NULL and are held as
    /// plain short. The remaining numeric columns allow NULL and are held as Nullable&lt;short&gt;,
    /// so a NULL arrives as null rather than being confused with 0.
    /// </summary>
    public class ID_Command_306Result
    {
        /// <summary>
        /// LINQ to SQL finds this field through the Storage string on SITE_ID. Renaming it without
        /// changing that string breaks the mapping at run time, because the compiler does not check
        /// the string.
        /// </summary>
        private short _SITE_ID;

        private short _Channel_ID;

        private short _SCP_ID;

        private short _SIO_ID;

        private short _Mercury_SIO_Index;

        private short _Input_ID;

        private short _Mercury_Input_Index;

        private short _MonitorPoint_ID;

        /// <summary>
        /// From here on the columns may be NULL. A NULL leaves HasValue false, so callers must test
        /// HasValue, or use GetValueOrDefault, before reading Value.
        /// </summary>
        private System.Nullable<short> _Mercury_MonitorPoint_Index;

        private System.Nullable<short> _MonitorPointMode_ID;

        private System.Nullable<short> _LogFunctionCode_ID;

        private System.Nullable<short> _Entry_Delay;

        private System.Nullable<short> _Exit_Delay;

        /// <summary>
        /// Declared NVarChar(255) without NOT NULL, so the string can be null as well as empty, and
        /// it can hold up to 255 characters.
        /// </summary>
        private string _ComputerName;

        /// <summary>
        /// LINQ to SQL needs a public parameterless constructor to create each row before it fills
        /// the fields. Adding required parameters here would stop the rows from being built.
        /// </summary>
        public ID_Command_306Result()
        {
        }

        /// <summary>
        /// Because Storage is given, values read from the database go into _SITE_ID directly. The
        /// setter below runs only when code assigns the property itself, not while rows are being
        /// loaded.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
        public short SITE_ID
        {
            get
            {
                return this._SITE_ID;
            }
            set
            {
                // The write is skipped when the value is unchanged. No change notification is
                // raised either way, so the comparison only avoids a redundant assignment and has
                // no other effect.
                if ((this._SITE_ID != value))
                {
                    this._SITE_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
        public short Channel_ID
        {
            get
            {
                return this._Channel_ID;
            }
            set
            {
                if ((this._Channel_ID != value))
                {
                    this._Channel_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
        public short SIO_ID
        {
            get
            {
                return this._SIO_ID;
            }
            set
            {
                if ((this._SIO_ID != value))
                {
                    this._SIO_ID = value;
                }
            }
        }

        /// <summary>
        /// The NOT NULL columns end here. A short holds -32768 to 32767, the same range as
        /// SmallInt, so every value the column can hold fits without overflow.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_Index", DbType="SmallInt NOT NULL")]
        public short Mercury_SIO_Index
        {
            get
            {
                return this._Mercury_SIO_Index;
            }
            set
            {
                if ((this._Mercury_SIO_Index != value))
                {
                    this._Mercury_SIO_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Input_ID", DbType="SmallInt NOT NULL")]
        public short Input_ID
        {
            get
            {
                return this._Input_ID;
            }
            set
            {
                if ((this._Input_ID != value))
                {
                    this._Input_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Input_Index", DbType="SmallInt NOT NULL")]
        public short Mercury_Input_Index
        {
            get
            {
                return this._Mercury_Input_Index;
            }
            set
            {
                if ((this._Mercury_Input_Index != value))
                {
                    this._Mercury_Input_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MonitorPoint_ID", DbType="SmallInt NOT NULL")]
        public short MonitorPoint_ID
        {
            get
            {
                return this._MonitorPoint_ID;
            }
            set
            {
                if ((this._MonitorPoint_ID != value))
                {
                    this._MonitorPoint_ID = value;
                }
            }
        }

        /// <summary>
        /// For Nullable&lt;short&gt;, != is lifted. Null against 5 counts as different and null
        /// against null as equal, so assigning null over 5 clears the field, while assigning null
        /// over null does nothing.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_MonitorPoint_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_MonitorPoint_Index
        {
            get
            {
                return this._Mercury_MonitorPoint_Index;
            }
            set
            {
                if ((this._Mercury_MonitorPoint_Index != value))
                {
                    this._Mercury_MonitorPoint_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MonitorPointMode_ID", DbType="SmallInt")]
        public System.Nullable<short> MonitorPointMode_ID
        {
            get
            {
                return this._MonitorPointMode_ID;
            }
            set
            {
                if ((this._MonitorPointMode_ID != value))
                {
                    this._MonitorPointMode_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LogFunctionCode_ID", DbType="SmallInt")]
        public System.Nullable<short> LogFunctionCode_ID
        {
            get
            {
                return this._LogFunctionCode_ID;
            }
            set
            {
                if ((this._LogFunctionCode_ID != value))
                {
                    this._LogFunctionCode_ID = value;
                }
            }
        }

        /// <summary>
        /// Entry_Delay and Exit_Delay are nullable like the fields before them. A row with no delay
        /// stored gives null here, which is distinct from a delay of 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Entry_Delay", DbType="SmallInt")]
        public System.Nullable<short> Entry_Delay
        {
            get
            {
                return this._Entry_Delay;
            }
            set
            {
                if ((this._Entry_Delay != value))
                {
                    this._Entry_Delay = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Exit_Delay", DbType="SmallInt")]
        public System.Nullable<short> Exit_Delay
        {
            get
            {
                return this._Exit_Delay;
            }
            set
            {
                if ((this._Exit_Delay != value))
                {
                    this._Exit_Delay = value;
                }
            }
        }

        /// <summary>
        /// For strings, != compares contents. Assigning a different string object with the same
        /// characters keeps the existing instance, and assigning null over a non-null name clears
        /// it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                // The ordinal content comparison means a name differing only in letter case counts
                // as a change and is stored.
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }

    /// <summary>
    /// Result row with the same five leading key columns as ID_Command_306Result, followed by
    /// output and control-point columns. Only SITE_ID keeps the compare-before-assign setter. The
    /// other properties assign unconditionally, which behaves the same, because neither form raises
    /// notifications and LINQ to SQL fills the fields through Storage anyway.
    /// </summary>
    public class ID_Command_307Result
    {
        private short _SITE_ID;
        private short _Channel_ID;
        private short _SCP_ID;
        private short _SIO_ID;
        private short _Mercury_SIO_Index;
        private short _Output_ID;
        private short _Mercury_Output_Index;
        private short _ControlPoint_ID;
        /// <summary>
        /// Only the last three fields allow NULL. Mercury_ControlPoint_Index and DefaultPulse use
        /// Nullable&lt;short&gt; so that a missing value stays null instead of becoming 0.
        /// </summary>
        private System.Nullable<short> _Mercury_ControlPoint_Index;
        private System.Nullable<short> _DefaultPulse;
        private string _ComputerName;

        public ID_Command_307Result()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]        
        public short SITE_ID
        {
            get
            {
                return this._SITE_ID;
            }
            set
            {
                if ((this._SITE_ID != value))
                {
                    this._SITE_ID = value;
                }
            }
        }

        /// <summary>
        /// An expression-bodied property paired with Storage still works: LINQ to SQL writes to
        /// _Channel_ID, and the getter returns whatever was stored.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
        public short Channel_ID { get => _Channel_ID; set => _Channel_ID = value; }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
        public short SCP_ID { get => _SCP_ID; set => _SCP_ID = value; }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
        public short SIO_ID { get => _SIO_ID; set => _SIO_ID = value; }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_Index", DbType="SmallInt NOT NULL")]
        public short Mercury_SIO_Index { get => _Mercury_SIO_Index; set => _Mercury_SIO_Index = value; }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Output_ID", DbType="SmallInt NOT NULL")]
        public short Output_ID { get => _Output_ID; set => _Output_ID = value; }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Output_Index", DbType="SmallInt NOT NULL")]
        public short Mercury_Output_Index { get => _Mercury_Output_Index; set => _Mercury_Output_Index = value; }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ControlPoint_ID", DbType="SmallInt NOT NULL")]
        public short ControlPoint_ID { get => _ControlPoint_ID; set => _ControlPoint_ID = value; }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ControlPoint_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_ControlPoint_Index { get => _Mercury_ControlPoint_Index; set => _Mercury_ControlPoint_Index = value; }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultPulse", DbType="SmallInt")]
        public System.Nullable<short> DefaultPulse { get => _DefaultPulse; set => _DefaultPulse = value; }

        /// <summary>
        /// Unlike ID_Command_501Result, this ComputerName may be null, so callers reading both
        /// shapes cannot assume a value.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
        public string ComputerName { get => _ComputerName; set => _ComputerName = value; }
    }

    /// <summary>
    /// Three-column result row in which every column allows NULL, including SCP_ID, which is NOT
    /// NULL in the two shapes above. Code that reads SCP_ID from these rows has to handle a missing
    /// value.
    /// </summary>
    public class ID_Command_314Result
    {

        private System.Nullable<short> _SCP_ID;

        /// <summary>
        /// Held as Nullable&lt;int&gt; because the column is Int, not SmallInt. A value such as
        /// 40000 fits here but would overflow a short, so narrowing it to match the other index
        /// fields would break such rows.
        /// </summary>
        private System.Nullable<int> _Mercury_TimeZone_Index;

        private string _ComputerName;

        public ID_Command_314Result()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt")]
        public System.Nullable<short> SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                // The lifted comparison treats null and a value as different, so the first
                // assignment of any number to a fresh instance always stores it.
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_TimeZone_Index", DbType = "Int")]
        public System.Nullable<int> Mercury_TimeZone_Index
        {
            get
            {
                return this._Mercury_TimeZone_Index;
            }
            set
            {
                if ((this._Mercury_TimeZone_Index != value))
                {
                    this._Mercury_TimeZone_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ComputerName", DbType = "NVarChar(255)")]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }

    /// <summary>
    /// Two-column result row pairing a nullable SCP_ID with a nullable Mercury_AccessArea_Index,
    /// plus ComputerName. Either column can be null, independently of the other.
    /// </summary>
    public class ID_Command_322Result
    {

        private System.Nullable<short> _SCP_ID;

        /// <summary>
        /// SmallInt column in a Nullable&lt;short&gt;, so values run from -32768 to 32767, or null.
        /// </summary>
        private System.Nullable<short> _Mercury_AccessArea_Index;

        private string _ComputerName;

        public ID_Command_322Result()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_AccessArea_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_AccessArea_Index
        {
            get
            {
                return this._Mercury_AccessArea_Index;
            }
            set
            {
                if ((this._Mercury_AccessArea_Index != value))
                {
                    this._Mercury_AccessArea_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }

    /// <summary>
    /// Result row of four nullable numeric columns plus ComputerName. FacilityCode is the only Int
    /// among them; the others are SmallInt.
    /// </summary>
    public class ID_Command_331Result
    {
        private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _CardFormat_ID;

        private System.Nullable<short> _Mercury_CardFormat_Index;

        /// <summary>
        /// Int column, so values above 32767 are valid here even though the neighbouring fields
        /// stop at that limit. For example, 70000 is kept intact.
        /// </summary>
        private System.Nullable<int> _FacilityCode;

        private string _ComputerName;

        public ID_Command_331Result()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardFormat_ID", DbType="SmallInt")]
        public System.Nullable<short> CardFormat_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_CardFormat_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_CardFormat_Index
        {
            get
            {
                return this._Mercury_CardFormat_Index;
            }
            set
            {
                if ((this._Mercury_CardFormat_Index != value))
                {
                    this._Mercury_CardFormat_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FacilityCode", DbType="Int")]
        public System.Nullable<int> FacilityCode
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }

    /// <summary>
    /// Result row whose field order differs from the order in which the properties are declared.
    /// Columns are matched to properties by name (the property name, as no Name is set), so the
    /// declaration order does not need to follow the query's column order.
    /// </summary>
    public class ID_Command_501Result
    {
        /// <summary>
        /// The only NOT NULL numeric column in this shape. A row always carries a value for it, and
        /// 0 here is a real value, not a missing one.
        /// </summary>
        private short _MaxRelaysPerAcr;
        private System.Nullable<short> _MaxElevatorAccessLevels;
        private string _ComputerName;
        private System.Nullable<short> _SCP_ID;
                
        public ID_Command_501Result()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxRelaysPerAcr", DbType="SmallInt NOT NULL")]
        public short MaxRelaysPerAcr
        {
            get
            {
                return this._MaxRelaysPerAcr;
            }
            set
            {
                if ((this._MaxRelaysPerAcr != value))
                {
                    this._MaxRelaysPerAcr = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxElevatorAccessLevels", DbType="SmallInt")]
        public System.Nullable<short> MaxElevatorAccessLevels
        {
            get
            {
                return this._MaxElevatorAccessLevels;
            }
            set
            {
                if ((this._MaxElevatorAccessLevels != value))
                {
                    this._MaxElevatorAccessLevels = value;
                }
            }
        }
        
        /// <summary>
        /// CanBeNull=false tells LINQ to SQL that this column never holds NULL. The string type
        /// itself still accepts null if code assigns one, so the attribute is a mapping rule, not a
        /// guarantee enforced by the setter.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }

        /// <summary>
        /// Declared last but mapped by name, so this position has no effect on which column fills
        /// it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID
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
    }

    /// <summary>
    /// Result row that combines a required SmallInt key with nullable columns and a variable-length
    /// binary column. It is the only shape here that carries raw bytes rather than numbers or text.
    /// </summary>
    public class ID_Command_502Result
    {
        private short _ElevAccessLevel_ID;
        private System.Nullable<short> _SCP_ID;
        /// <summary>
        /// Int column in a Nullable&lt;int&gt;, unlike the SmallInt indexes in the other shapes.
        /// Values above 32767 therefore arrive intact.
        /// </summary>
        private System.Nullable<int> _Mercury_ElevAccessLevel_Index;
        /// <summary>
        /// Holds System.Data.Linq.Binary rather than byte[]. Binary wraps the bytes, and ToArray
        /// gives them back as an array for callers that need one.
        /// </summary>
        private System.Data.Linq.Binary _RelayTimeZoneArray;
        private string _ComputerName;
                
        public ID_Command_502Result()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ElevAccessLevel_ID", DbType="SmallInt NOT NULL")]
        public short ElevAccessLevel_ID
        {
            get
            {
                return this._ElevAccessLevel_ID;
            }
            set
            {
                if ((this._ElevAccessLevel_ID != value))
                {
                    this._ElevAccessLevel_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ElevAccessLevel_Index", DbType="Int")]
        public System.Nullable<int> Mercury_ElevAccessLevel_Index
        {
            get
            {
                return this._Mercury_ElevAccessLevel_Index;
            }
            set
            {
                if ((this._Mercury_ElevAccessLevel_Index != value))
                {
                    this._Mercury_ElevAccessLevel_Index = value;
                }
            }
        }

        /// <summary>
        /// VarBinary(256) carries at most 256 bytes and can be NULL. When it is NULL the field
        /// stays null, so calling ToArray or Length on it would throw; callers must check for null
        /// first.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RelayTimeZoneArray", DbType="VarBinary(256)")]
        public System.Data.Linq.Binary RelayTimeZoneArray
        {
            get
            {
                return this._RelayTimeZoneArray;
            }
            set
            {
                if ((this._RelayTimeZoneArray != value))
                {
                    this._RelayTimeZoneArray = value;
                }
            }
        }

        /// <summary>
        /// NVarChar(255) without NOT NULL, so a row can arrive with no ComputerName at all. This
        /// matches most shapes here but not ID_Command_501Result, where the column is required.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }
}
