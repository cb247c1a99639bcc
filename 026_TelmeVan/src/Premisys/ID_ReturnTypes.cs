/*
 * Holds the row shapes that LINQ to SQL fills when the numbered ID_Command queries return results,
 * one class per query, with one private field and one mapped property for each returned column.
 * Each ColumnAttribute names its backing field in Storage, so a DataContext loading a row writes
 * that field directly, while code that sets a property goes through a setter that assigns only
 * when the new value differs. NOT NULL SQL columns map to plain value types, and nullable ones map
 * to Nullable<T>, string or Binary. A new instance therefore holds zeros, false or nulls until a
 * row fills it, and the classes share no state and need no call order.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// Result row for command 116, with five columns; AccessLvl_ID is the only one declared NOT
    /// NULL.
    /// </summary>
    public class ID_Command_116Result
    {
        /// <summary>
        /// Plain short because the column is NOT NULL, so a freshly constructed instance reads 0
        /// here rather than null.
        /// </summary>
        private short _AccessLvl_ID;

        /// <summary>
        /// Nullable because the SmallInt column allows NULL; HasValue is false when the row carried
        /// NULL, and also before any row is loaded.
        /// </summary>
        private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _Mercury_AccessLevel_Index;

        /// <summary>
        /// Wraps a VarBinary(128) column, so a loaded value holds at most 128 bytes; it stays null
        /// when the column is NULL or nothing has been loaded.
        /// </summary>
        private System.Data.Linq.Binary _ACRTZArray;

        /// <summary>
        /// NVarChar(255) text, null when the column is NULL.
        /// </summary>
        private string _ComputerName;

        /// <summary>
        /// Leaves every field at its default so LINQ to SQL can create the object first and then
        /// fill it column by column.
        /// </summary>
        public ID_Command_116Result()
        {
        }

        /// <summary>
        /// Storage points the mapper at _AccessLvl_ID, so loading rows writes the field and
        /// bypasses this setter; DbType records the SQL type and nullability the query returns.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AccessLvl_ID", DbType = "SmallInt NOT NULL")]
        public short AccessLvl_ID
        {
            get
            {
                return this._AccessLvl_ID;
            }
            set
            {
                // Assigns only on a change; the class raises no change notifications, so skipping
                // an equal value just avoids a redundant write.
                if ((this._AccessLvl_ID != value))
                {
                    this._AccessLvl_ID = value;
                }
            }
        }
        /// <summary>
        /// The same SCP_ID name is NOT NULL in ID_Command_120Result, ID_Command_121Result and
        /// ID_Command_207Result but nullable here, so values moved between these classes need a
        /// null check.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt")]
        public System.Nullable<short> SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                // Lifted comparison on Nullable<short>: a current null against a new 5 counts as
                // different and stores 5, while null against null counts as equal and skips the
                // write.
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        /// <summary>
        /// Nullable SmallInt kept separate from AccessLvl_ID, so a row can carry the level ID while
        /// this column is NULL.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_AccessLevel_Index", DbType = "SmallInt")]
        public System.Nullable<short> Mercury_AccessLevel_Index
        {
            get
            {
                return this._Mercury_AccessLevel_Index;
            }
            set
            {
                if ((this._Mercury_AccessLevel_Index != value))
                {
                    this._Mercury_AccessLevel_Index = value;
                }
            }
        }

        /// <summary>
        /// VarBinary(128) maps to System.Data.Linq.Binary rather than byte[], which gives the
        /// setter below a content comparison.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ACRTZArray", DbType = "VarBinary(128)")]
        public System.Data.Linq.Binary ACRTZArray
        {
            get
            {
                return this._ACRTZArray;
            }
            set
            {
                // Binary overloads the inequality operator to compare byte contents, so assigning
                // a different Binary with the same bytes keeps the existing instance.
                if ((this._ACRTZArray != value))
                {
                    this._ACRTZArray = value;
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
                // String inequality compares characters, not references, so assigning an equal
                // copy leaves the current instance in place; null against a non-null string counts
                // as different.
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }

    /// <summary>
    /// Result row for command 120, with five columns; SCP_ID is its only NOT NULL column.
    /// </summary>
    public class ID_Command_120Result
    {
        private string _ComputerName;

        /// <summary>
        /// Non-nullable here, unlike the same-named field in ID_Command_116Result and
        /// ID_Command_124Result, so it reads 0 on a new instance.
        /// </summary>
        private short _SCP_ID;

        /// <summary>
        /// Nullable SmallInt; null when the query returns NULL for this column.
        /// </summary>
        private System.Nullable<short> _Mercury_MPG_Index;

        /// <summary>
        /// VarBinary(256) column, twice the 128-byte limit of ACRTZArray in ID_Command_116Result.
        /// </summary>
        private System.Data.Linq.Binary _MonitorPointGroupArray;

        /// <summary>
        /// Stored apart from MonitorPointGroupArray; nothing in this class checks the count against
        /// the array's length, so a caller that needs them to agree must check it.
        /// </summary>
        private System.Nullable<short> _MonitorPointGroupPointCount;

        /// <summary>
        /// Fields keep their defaults: null string, 0 for SCP_ID and null for the nullable and
        /// Binary columns.
        /// </summary>
        public ID_Command_120Result()
        {
        }

        /// <summary>
        /// ComputerName maps to NVarChar(255), the same as in the other four result classes.
        /// </summary>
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

        /// <summary>
        /// Storage names _SCP_ID, so loaded values bypass this setter's comparison.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt NOT NULL")]
        public short SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                // short comparison; setting 0 on a new instance matches the default and skips the
                // write.
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_MPG_Index", DbType = "SmallInt")]
        public System.Nullable<short> Mercury_MPG_Index
        {
            get
            {
                return this._Mercury_MPG_Index;
            }
            set
            {
                // Nullable<short> comparison treats null and a value as different, so clearing a
                // loaded index to null is stored.
                if ((this._Mercury_MPG_Index != value))
                {
                    this._Mercury_MPG_Index = value;
                }
            }
        }

        /// <summary>
        /// VarBinary(256): a loaded value holds no more than 256 bytes.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MonitorPointGroupArray", DbType = "VarBinary(256)")]
        public System.Data.Linq.Binary MonitorPointGroupArray
        {
            get
            {
                return this._MonitorPointGroupArray;
            }
            set
            {
                // Content comparison through Binary's operator, as for ACRTZArray.
                if ((this._MonitorPointGroupArray != value))
                {
                    this._MonitorPointGroupArray = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MonitorPointGroupPointCount", DbType = "SmallInt")]
        public System.Nullable<short> MonitorPointGroupPointCount
        {
            get
            {
                return this._MonitorPointGroupPointCount;
            }
            set
            {
                // Null against a count of 0 counts as different, so setting 0 on a new instance
                // does store it.
                if ((this._MonitorPointGroupPointCount != value))
                {
                    this._MonitorPointGroupPointCount = value;
                }
            }
        }
    }

    /// <summary>
    /// Result row for command 121, the widest class here with thirteen columns; SITE_ID, Channel_ID
    /// and SCP_ID are NOT NULL and the other ten accept NULL.
    /// </summary>
    public class ID_Command_121Result
    {
        /// <summary>
        /// NOT NULL SmallInt, so it reads 0 until a row is loaded.
        /// </summary>
        private short _SITE_ID;

        private short _Channel_ID;

        private short _SCP_ID;

        private string _ComputerName;

        /// <summary>
        /// Nullable, so a row can carry the site, channel and SCP identifiers while this area
        /// column is NULL.
        /// </summary>
        private System.Nullable<short> _AccessArea_ID;

        private System.Nullable<short> _Mercury_AccessArea_Index;

        /// <summary>
        /// Typed as Nullable&lt;short&gt; rather than bool, so callers see the raw small integer
        /// and three states: null, zero or any other value.
        /// </summary>
        private System.Nullable<short> _Multi_Occupancy;

        /// <summary>
        /// Also a nullable SmallInt rather than a bool, with the same three states as
        /// Multi_Occupancy.
        /// </summary>
        private System.Nullable<short> _Occupancy_Control_Enable;

        /// <summary>
        /// The four Occupancy values use Int columns and Nullable&lt;int&gt;, so values above 32767
        /// fit here but would overflow the short-typed fields of this class.
        /// </summary>
        private System.Nullable<int> _Occupancy_Set;

        private System.Nullable<int> _Occupancy_Max;

        private System.Nullable<int> _Occupancy_Up;

        private System.Nullable<int> _Occupancy_Down;

        /// <summary>
        /// Nullable SmallInt; null both for a NULL column and on a new instance.
        /// </summary>
        private System.Nullable<short> _AccessAreaMode_ID;

        /// <summary>
        /// Every field starts at its default: the three identifiers at 0, and the string and the
        /// ten nullable columns at null.
        /// </summary>
        public ID_Command_121Result()
        {
        }

        /// <summary>
        /// Storage is _SITE_ID, so the mapper fills the field without calling this setter.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SITE_ID", DbType = "SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Channel_ID", DbType = "SmallInt NOT NULL")]
        public short Channel_ID
        {
            get
            {
                return this._Channel_ID;
            }
            set
            {
                // Plain short comparison; equal values skip the assignment.
                if ((this._Channel_ID != value))
                {
                    this._Channel_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AccessArea_ID", DbType = "SmallInt")]
        public System.Nullable<short> AccessArea_ID
        {
            get
            {
                return this._AccessArea_ID;
            }
            set
            {
                // Lifted comparison: 3 against null is different and stores 3, while null against
                // null is skipped.
                if ((this._AccessArea_ID != value))
                {
                    this._AccessArea_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_AccessArea_Index", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Multi_Occupancy", DbType = "SmallInt")]
        public System.Nullable<short> Multi_Occupancy
        {
            get
            {
                return this._Multi_Occupancy;
            }
            set
            {
                if ((this._Multi_Occupancy != value))
                {
                    this._Multi_Occupancy = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Occupancy_Control_Enable", DbType = "SmallInt")]
        public System.Nullable<short> Occupancy_Control_Enable
        {
            get
            {
                return this._Occupancy_Control_Enable;
            }
            set
            {
                if ((this._Occupancy_Control_Enable != value))
                {
                    this._Occupancy_Control_Enable = value;
                }
            }
        }

        /// <summary>
        /// Int rather than SmallInt, mapped to Nullable&lt;int&gt;.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Occupancy_Set", DbType = "Int")]
        public System.Nullable<int> Occupancy_Set
        {
            get
            {
                return this._Occupancy_Set;
            }
            set
            {
                // Nullable<int> comparison: a current 40 against a new 40 is skipped, and 40
                // against null stores null.
                if ((this._Occupancy_Set != value))
                {
                    this._Occupancy_Set = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Occupancy_Max", DbType = "Int")]
        public System.Nullable<int> Occupancy_Max
        {
            get
            {
                return this._Occupancy_Max;
            }
            set
            {
                if ((this._Occupancy_Max != value))
                {
                    this._Occupancy_Max = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Occupancy_Up", DbType = "Int")]
        public System.Nullable<int> Occupancy_Up
        {
            get
            {
                return this._Occupancy_Up;
            }
            set
            {
                if ((this._Occupancy_Up != value))
                {
                    this._Occupancy_Up = value;
                }
            }
        }

        /// <summary>
        /// Int column mapped like the other Occupancy values, so it holds the full 32-bit range.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Occupancy_Down", DbType = "Int")]
        public System.Nullable<int> Occupancy_Down
        {
            get
            {
                return this._Occupancy_Down;
            }
            set
            {
                if ((this._Occupancy_Down != value))
                {
                    this._Occupancy_Down = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AccessAreaMode_ID", DbType = "SmallInt")]
        public System.Nullable<short> AccessAreaMode_ID
        {
            get
            {
                return this._AccessAreaMode_ID;
            }
            set
            {
                if ((this._AccessAreaMode_ID != value))
                {
                    this._AccessAreaMode_ID = value;
                }
            }
        }
    }

    /// <summary>
    /// Result row for command 124, with a nullable ActivationDate next to twelve NOT NULL int
    /// columns for activation and deactivation parts, plus SCP_ID, AccessLvl_ID, two nullable
    /// SmallInts and ComputerName.
    /// </summary>
    public class ID_Command_124Result
    {
        /// <summary>
        /// Nullable here, as in ID_Command_116Result, unlike the NOT NULL SCP_ID of the other three
        /// classes.
        /// </summary>
        private System.Nullable<short> _SCP_ID;

        private short _AccessLvl_ID;

        private System.Nullable<short> _Mercury_AccessLevel_Index;

        /// <summary>
        /// Nullable DateTime; a row can have this column NULL while the separate activation part
        /// columns, all NOT NULL, still carry integers.
        /// </summary>
        private System.Nullable<System.DateTime> _ActivationDate;

        /// <summary>
        /// Int NOT NULL maps to int, so a new instance reads 0 here and there is no null state to
        /// test.
        /// </summary>
        private int _ActivationYear;

        private int _ActivationMonth;

        private int _ActivationDay;

        private int _ActivationHour;

        private int _ActivationMinute;

        private int _ActivationSecond;

        /// <summary>
        /// The deactivation parts have no nullable DateTime beside them, so they are the only
        /// deactivation values this row carries.
        /// </summary>
        private int _DeactivationYear;

        private int _DeactivationMonth;

        private int _DeactivationDay;

        private int _DeactivationHour;

        private int _DeactivationMinute;

        private int _DeactivationSecond;

        /// <summary>
        /// Nullable SmallInt; null when the query returns NULL.
        /// </summary>
        private System.Nullable<short> _EscortCode_ID;

        private string _ComputerName;

        /// <summary>
        /// Leaves the twelve part columns and AccessLvl_ID at 0, and the other five fields at null.
        /// </summary>
        public ID_Command_124Result()
        {
        }

        /// <summary>
        /// Storage names _SCP_ID, so rows load without passing through the setter's null-aware
        /// comparison.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AccessLvl_ID", DbType = "SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_AccessLevel_Index", DbType = "SmallInt")]
        public System.Nullable<short> Mercury_AccessLevel_Index
        {
            get
            {
                return this._Mercury_AccessLevel_Index;
            }
            set
            {
                if ((this._Mercury_AccessLevel_Index != value))
                {
                    this._Mercury_AccessLevel_Index = value;
                }
            }
        }

        /// <summary>
        /// DbType DateTime maps to Nullable&lt;DateTime&gt;; HasValue is false for a NULL column.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActivationDate", DbType = "DateTime")]
        public System.Nullable<System.DateTime> ActivationDate
        {
            get
            {
                return this._ActivationDate;
            }
            set
            {
                // Lifted comparison on Nullable<DateTime>: a new non-null date against a current
                // null counts as different and is stored.
                if ((this._ActivationDate != value))
                {
                    this._ActivationDate = value;
                }
            }
        }

        /// <summary>
        /// Storage is _ActivationYear, so loading the NOT NULL Int bypasses this setter.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActivationYear", DbType = "Int NOT NULL")]
        public int ActivationYear
        {
            get
            {
                return this._ActivationYear;
            }
            set
            {
                // int comparison; setting 0 on a new instance matches the default and does
                // nothing.
                if ((this._ActivationYear != value))
                {
                    this._ActivationYear = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActivationMonth", DbType = "Int NOT NULL")]
        public int ActivationMonth
        {
            get
            {
                return this._ActivationMonth;
            }
            set
            {
                if ((this._ActivationMonth != value))
                {
                    this._ActivationMonth = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActivationDay", DbType = "Int NOT NULL")]
        public int ActivationDay
        {
            get
            {
                return this._ActivationDay;
            }
            set
            {
                if ((this._ActivationDay != value))
                {
                    this._ActivationDay = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActivationHour", DbType = "Int NOT NULL")]
        public int ActivationHour
        {
            get
            {
                return this._ActivationHour;
            }
            set
            {
                if ((this._ActivationHour != value))
                {
                    this._ActivationHour = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActivationMinute", DbType = "Int NOT NULL")]
        public int ActivationMinute
        {
            get
            {
                return this._ActivationMinute;
            }
            set
            {
                if ((this._ActivationMinute != value))
                {
                    this._ActivationMinute = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActivationSecond", DbType = "Int NOT NULL")]
        public int ActivationSecond
        {
            get
            {
                return this._ActivationSecond;
            }
            set
            {
                if ((this._ActivationSecond != value))
                {
                    this._ActivationSecond = value;
                }
            }
        }

        /// <summary>
        /// Same mapping pattern as the activation columns: Int NOT NULL to int, stored through its
        /// own field.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DeactivationYear", DbType = "Int NOT NULL")]
        public int DeactivationYear
        {
            get
            {
                return this._DeactivationYear;
            }
            set
            {
                if ((this._DeactivationYear != value))
                {
                    this._DeactivationYear = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DeactivationMonth", DbType = "Int NOT NULL")]
        public int DeactivationMonth
        {
            get
            {
                return this._DeactivationMonth;
            }
            set
            {
                if ((this._DeactivationMonth != value))
                {
                    this._DeactivationMonth = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DeactivationDay", DbType = "Int NOT NULL")]
        public int DeactivationDay
        {
            get
            {
                return this._DeactivationDay;
            }
            set
            {
                if ((this._DeactivationDay != value))
                {
                    this._DeactivationDay = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DeactivationHour", DbType = "Int NOT NULL")]
        public int DeactivationHour
        {
            get
            {
                return this._DeactivationHour;
            }
            set
            {
                if ((this._DeactivationHour != value))
                {
                    this._DeactivationHour = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DeactivationMinute", DbType = "Int NOT NULL")]
        public int DeactivationMinute
        {
            get
            {
                return this._DeactivationMinute;
            }
            set
            {
                if ((this._DeactivationMinute != value))
                {
                    this._DeactivationMinute = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DeactivationSecond", DbType = "Int NOT NULL")]
        public int DeactivationSecond
        {
            get
            {
                return this._DeactivationSecond;
            }
            set
            {
                if ((this._DeactivationSecond != value))
                {
                    this._DeactivationSecond = value;
                }
            }
        }

        /// <summary>
        /// Nullable SmallInt mapped to Nullable&lt;short&gt;.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_EscortCode_ID", DbType = "SmallInt")]
        public System.Nullable<short> EscortCode_ID
        {
            get
            {
                return this._EscortCode_ID;
            }
            set
            {
                if ((this._EscortCode_ID != value))
                {
                    this._EscortCode_ID = value;
                }
            }
        }

        /// <summary>
        /// NVarChar(255), so a loaded name holds at most 255 characters, or null when the column is
        /// NULL.
        /// </summary>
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
    /// Result row for command 207, with three NOT NULL identifiers, ComputerName, a NOT NULL bit
    /// and two port columns, one of them nullable.
    /// </summary>
    public class ID_Command_207Result
    {
        private short _SITE_ID;

        private short _Channel_ID;

        private short _SCP_ID;

        private string _ComputerName;

        /// <summary>
        /// Bit NOT NULL maps to bool, which is false on a new instance and never null.
        /// </summary>
        private bool _IsRedundant;

        /// <summary>
        /// SmallInt NOT NULL maps to short, range -32768 to 32767; a port number above 32767 could
        /// not be stored in this column or field.
        /// </summary>
        private short _PortNumber;

        /// <summary>
        /// Nullable SmallInt; null when the row has no alternate port value.
        /// </summary>
        private System.Nullable<short> _AltPortNumber;

        /// <summary>
        /// Fields start at their defaults: 0 for the shorts, false for IsRedundant, and null for
        /// ComputerName and AltPortNumber.
        /// </summary>
        public ID_Command_207Result()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SITE_ID", DbType = "SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Channel_ID", DbType = "SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt NOT NULL")]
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

        /// <summary>
        /// Storage is _IsRedundant, so the mapper writes the bool field directly when a row loads.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_IsRedundant", DbType = "Bit NOT NULL")]
        public bool IsRedundant
        {
            get
            {
                return this._IsRedundant;
            }
            set
            {
                // bool comparison; setting false on a new instance matches the default and skips
                // the write.
                if ((this._IsRedundant != value))
                {
                    this._IsRedundant = value;
                }
            }
        }

        /// <summary>
        /// Storage is _PortNumber; the mapped value has the short range noted on the field.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_PortNumber", DbType = "SmallInt NOT NULL")]
        public short PortNumber
        {
            get
            {
                return this._PortNumber;
            }
            set
            {
                if ((this._PortNumber != value))
                {
                    this._PortNumber = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AltPortNumber", DbType = "SmallInt")]
        public System.Nullable<short> AltPortNumber
        {
            get
            {
                return this._AltPortNumber;
            }
            set
            {
                // Lifted comparison on Nullable<short>, as in the other nullable setters: null
                // against a port value is different and stores it.
                if ((this._AltPortNumber != value))
                {
                    this._AltPortNumber = value;
                }
            }
        }
    }
}
