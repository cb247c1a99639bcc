/*
 * Holds one row of a LINQ to SQL query result that carries trigger settings: IDs, an index, a
 * CodeMap, a time zone, four trigger variables and four arguments. There is no TableAttribute, so
 * the class maps no table. When LINQ to SQL reads a row, it calls the parameterless constructor
 * and then writes each private field named as Storage in a ColumnAttribute, without going through
 * the setters. The setters run only when other code assigns a value. No state is shared with other
 * classes, and no call order is required.
 */
using System;
using System.Data;
using System.Linq.Expressions;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// Every column here is nullable, even the IDs, so a missing value is null rather than 0. Check
    /// HasValue or use GetValueOrDefault before doing arithmetic, because lifted operators turn any
    /// null operand into null.
    /// </summary>
    public class ID_Command_117Result
    {
        private System.Nullable<short> _GlobalTrigger_ID;

        private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _GlobalProcedure_ID;

        private System.Nullable<short> _GlobalActionGroup_ID;

        /// <summary>
        /// A Nullable&lt;bool&gt; has three states, true, false and null, so "not true" may also
        /// mean "no value".
        /// </summary>
        private System.Nullable<bool> _ExecuteActionGroup;

        private System.Nullable<short> _SCP_Trigger_Index;

        private System.Nullable<short> _SourceType_ID;

        private System.Nullable<short> _SourceItem_ID;

        /// <summary>
        /// The only field stored as a long. It maps a BigInt column and can hold values up to
        /// 9,223,372,036,854,775,807, which would overflow any of the short fields.
        /// </summary>
        private System.Nullable<long> _CodeMap;

        private System.Nullable<short> _TimeZone_ID;

        private System.Nullable<short> _TransactionType_ID;

        private System.Nullable<short> _TriggerVariableA;

        private System.Nullable<short> _TriggerVariableB;

        private System.Nullable<short> _TriggerVariableC;

        private System.Nullable<short> _TriggerVariableD;

        private System.Nullable<short> _Argument1;

        private System.Nullable<short> _Argument2;

        private System.Nullable<short> _Argument3;

        private System.Nullable<short> _Argument4;

        /// <summary>
        /// LINQ to SQL needs this parameterless constructor to create the object before it fills
        /// the fields. Removing it, or adding only constructors that take parameters, stops the row
        /// from being materialized.
        /// </summary>
        public ID_Command_117Result()
        {
        }

        /// <summary>
        /// SmallInt maps to short, which holds −32,768 to 32,767. A value outside that range cannot
        /// come from this column.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_GlobalTrigger_ID", DbType = "SmallInt")]
        public System.Nullable<short> GlobalTrigger_ID
        {
            get
            {
                return this._GlobalTrigger_ID;
            }
            // The lifted != also handles null. If the field is 5 and value is null, 5 != null is
            // true and the field becomes null. If both are null, the result is false and nothing
            // is assigned.
            set
            {
                if ((this._GlobalTrigger_ID != value))
                {
                    this._GlobalTrigger_ID = value;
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_GlobalProcedure_ID", DbType = "SmallInt")]
        public System.Nullable<short> GlobalProcedure_ID
        {
            get
            {
                return this._GlobalProcedure_ID;
            }
            set
            {
                if ((this._GlobalProcedure_ID != value))
                {
                    this._GlobalProcedure_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_GlobalActionGroup_ID", DbType = "SmallInt")]
        public System.Nullable<short> GlobalActionGroup_ID
        {
            get
            {
                return this._GlobalActionGroup_ID;
            }
            set
            {
                if ((this._GlobalActionGroup_ID != value))
                {
                    this._GlobalActionGroup_ID = value;
                }
            }
        }

        /// <summary>
        /// Maps a Bit column to Nullable&lt;bool&gt;. SQL 1 becomes true, 0 becomes false, and NULL
        /// becomes a value with HasValue false.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ExecuteActionGroup", DbType = "Bit")]
        public System.Nullable<bool> ExecuteActionGroup
        {
            get
            {
                return this._ExecuteActionGroup;
            }
            // Comparing true with null gives true for !=, so setting null over true stores null.
            // Setting true over true skips the assignment.
            set
            {
                if ((this._ExecuteActionGroup != value))
                {
                    this._ExecuteActionGroup = value;
                }
            }
        }

        /// <summary>
        /// Stored as a short like the IDs. Nothing in this class checks its range or its sign.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_Trigger_Index", DbType = "SmallInt")]
        public System.Nullable<short> SCP_Trigger_Index
        {
            get
            {
                return this._SCP_Trigger_Index;
            }
            set
            {
                if ((this._SCP_Trigger_Index != value))
                {
                    this._SCP_Trigger_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SourceType_ID", DbType = "SmallInt")]
        public System.Nullable<short> SourceType_ID
        {
            get
            {
                return this._SourceType_ID;
            }
            set
            {
                if ((this._SourceType_ID != value))
                {
                    this._SourceType_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SourceItem_ID", DbType = "SmallInt")]
        public System.Nullable<short> SourceItem_ID
        {
            get
            {
                return this._SourceItem_ID;
            }
            set
            {
                if ((this._SourceItem_ID != value))
                {
                    this._SourceItem_ID = value;
                }
            }
        }

        /// <summary>
        /// The DbType is BigInt, so this property is typed long, unlike its SmallInt neighbours.
        /// Changing it to short would lose values above 32,767.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CodeMap", DbType = "BigInt")]
        public System.Nullable<long> CodeMap
        {
            get
            {
                return this._CodeMap;
            }
            set
            {
                // As in the other setters, an equal value leaves the field untouched. No event or
                // change notification is raised in either branch.
                if ((this._CodeMap != value))
                {
                    this._CodeMap = value;
                }
            }
        }

        /// <summary>
        /// Nullable like the rest. A row with no time zone gives null here, not a default ID.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TimeZone_ID", DbType = "SmallInt")]
        public System.Nullable<short> TimeZone_ID
        {
            get
            {
                return this._TimeZone_ID;
            }
            set
            {
                if ((this._TimeZone_ID != value))
                {
                    this._TimeZone_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TransactionType_ID", DbType = "SmallInt")]
        public System.Nullable<short> TransactionType_ID
        {
            get
            {
                return this._TransactionType_ID;
            }
            set
            {
                if ((this._TransactionType_ID != value))
                {
                    this._TransactionType_ID = value;
                }
            }
        }

        /// <summary>
        /// TriggerVariableA through TriggerVariableD share one shape: nullable SmallInt columns,
        /// each with its own backing field. If you add another variable, copy both the field and
        /// the matching Storage name exactly, because the mapping locates the field by that string.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TriggerVariableA", DbType = "SmallInt")]
        public System.Nullable<short> TriggerVariableA
        {
            get
            {
                return this._TriggerVariableA;
            }
            set
            {
                if ((this._TriggerVariableA != value))
                {
                    this._TriggerVariableA = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TriggerVariableB", DbType = "SmallInt")]
        public System.Nullable<short> TriggerVariableB
        {
            get
            {
                return this._TriggerVariableB;
            }
            set
            {
                if ((this._TriggerVariableB != value))
                {
                    this._TriggerVariableB = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TriggerVariableC", DbType = "SmallInt")]
        public System.Nullable<short> TriggerVariableC
        {
            get
            {
                return this._TriggerVariableC;
            }
            set
            {
                if ((this._TriggerVariableC != value))
                {
                    this._TriggerVariableC = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TriggerVariableD", DbType = "SmallInt")]
        public System.Nullable<short> TriggerVariableD
        {
            get
            {
                return this._TriggerVariableD;
            }
            set
            {
                if ((this._TriggerVariableD != value))
                {
                    this._TriggerVariableD = value;
                }
            }
        }

        /// <summary>
        /// The Argument1 through Argument4 columns here are SmallInt, so they are short. The
        /// same-named arguments in ID_Command_118Result are Int, and a value such as 40,000 fits
        /// there but not here.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument1", DbType = "SmallInt")]
        public System.Nullable<short> Argument1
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument2", DbType = "SmallInt")]
        public System.Nullable<short> Argument2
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument3", DbType = "SmallInt")]
        public System.Nullable<short> Argument3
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

        /// <summary>
        /// The Storage string must match the field name exactly, "_Argument4" here. If you rename
        /// the field without changing the string, the mapping can no longer find the field.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Argument4", DbType = "SmallInt")]
        public System.Nullable<short> Argument4
        {
            get
            {
                return this._Argument4;
            }
            set
            {
                // With the field at 7 and value 7, != is false and the assignment is skipped. With
                // value 8, the field becomes 8.
                if ((this._Argument4 != value))
                {
                    this._Argument4 = value;
                }
            }
        }
    }
}
