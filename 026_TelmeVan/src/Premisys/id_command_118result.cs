/*
 * Holds one row of a LINQ to SQL query result that carries action settings: a global action ID,
 * SCP_ID, an action type, eight integer arguments and one string argument. There is no
 * TableAttribute. LINQ to SQL creates the object with the parameterless constructor and fills the
 * private fields named in each ColumnAttribute's Storage directly. The setters apply only to
 * assignments made by other code, and they skip a write when the new value equals the old one.
 */
using System;
using System.Data;
using System.Linq.Expressions;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_Command_118Result
    {
        private System.Nullable<short> _GlobalAction_ID;

        private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _SCPActionType_ID;

        /// <summary>
        /// The argument fields map Int columns, so each holds −2,147,483,648 to 2,147,483,647. The
        /// arguments in ID_Command_117Result are short.
        /// </summary>
        private System.Nullable<int> _Argument1;

        private System.Nullable<int> _Argument2;

        private System.Nullable<int> _Argument3;

        private System.Nullable<int> _Argument4;

        private System.Nullable<int> _Argument5;

        private System.Nullable<int> _Argument6;

        private System.Nullable<int> _Argument7;

        private System.Nullable<int> _Argument8;

        /// <summary>
        /// The only reference-typed field. Null here means the column held NULL, and an empty
        /// string is a separate value.
        /// </summary>
        private string _StringArgument;

        /// <summary>
        /// LINQ to SQL calls this constructor to create each row before it sets the fields. Keep a
        /// parameterless constructor available.
        /// </summary>
        public ID_Command_118Result()
        {
        }

        /// <summary>
        /// The three ID columns are SmallInt, so they are short? rather than int?.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_GlobalAction_ID", DbType = "SmallInt")]
        public System.Nullable<short> GlobalAction_ID
        {
            get
            {
                return this._GlobalAction_ID;
            }
            set
            {
                if ((this._GlobalAction_ID != value))
                {
                    this._GlobalAction_ID = value;
                }
            }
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
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCPActionType_ID", DbType = "SmallInt")]
        public System.Nullable<short> SCPActionType_ID
        {
            get
            {
                return this._SCPActionType_ID;
            }
            set
            {
                if ((this._SCPActionType_ID != value))
                {
                    this._SCPActionType_ID = value;
                }
            }
        }

        /// <summary>
        /// A database NULL leaves Argument1 with HasValue false. Argument1 + 1 then yields null,
        /// not 1.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument1", DbType = "Int")]
        public System.Nullable<int> Argument1
        {
            get
            {
                return this._Argument1;
            }
            set
            {
                if ((this._Argument1 != value))
                {
                    this._Argument1 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument2", DbType = "Int")]
        public System.Nullable<int> Argument2
        {
            get
            {
                return this._Argument2;
            }
            set
            {
                if ((this._Argument2 != value))
                {
                    this._Argument2 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument3", DbType = "Int")]
        public System.Nullable<int> Argument3
        {
            get
            {
                return this._Argument3;
            }
            set
            {
                if ((this._Argument3 != value))
                {
                    this._Argument3 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument4", DbType = "Int")]
        public System.Nullable<int> Argument4
        {
            get
            {
                return this._Argument4;
            }
            set
            {
                if ((this._Argument4 != value))
                {
                    this._Argument4 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument5", DbType = "Int")]
        public System.Nullable<int> Argument5
        {
            get
            {
                return this._Argument5;
            }
            set
            {
                if ((this._Argument5 != value))
                {
                    this._Argument5 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument6", DbType = "Int")]
        public System.Nullable<int> Argument6
        {
            get
            {
                return this._Argument6;
            }
            set
            {
                if ((this._Argument6 != value))
                {
                    this._Argument6 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument7", DbType = "Int")]
        public System.Nullable<int> Argument7
        {
            get
            {
                return this._Argument7;
            }
            set
            {
                if ((this._Argument7 != value))
                {
                    this._Argument7 = value;
                }
            }
        }

        /// <summary>
        /// Argument8 is the last of the eight int arguments. Its Storage string must stay
        /// "_Argument8" for the mapping to find the field.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument8", DbType = "Int")]
        public System.Nullable<int> Argument8
        {
            get
            {
                return this._Argument8;
            }
            set
            {
                if ((this._Argument8 != value))
                {
                    this._Argument8 = value;
                }
            }
        }

        /// <summary>
        /// NVarChar(255) describes the column only. The setter does not check length, so a
        /// 300-character string can be stored here in memory.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_StringArgument", DbType = "NVarChar(255)")]
        public string StringArgument
        {
            get
            {
                return this._StringArgument;
            }
            set
            {
                // For strings, != compares contents. Assigning a different instance that holds the
                // same text skips the write and keeps the existing reference. Assigning null over
                // "x" stores null.
                if ((this._StringArgument != value))
                {
                    this._StringArgument = value;
                }
            }
        }
    }
}
