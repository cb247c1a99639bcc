/*
 * Holds one row of a query result whose columns describe an ACR elevator record, mapped for LINQ
 * to SQL through a ColumnAttribute on each property. LINQ to SQL creates an instance with the
 * public parameterless constructor and fills it column by column. Each attribute names a Storage
 * field, so the mapper writes straight into that private field instead of calling the setter.
 * Every column is a SQL SmallInt, exposed as short, and ACR_ID is the only column declared NOT
 * NULL and the only non-nullable member. Instances share no state and need no order of calls.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq.Expressions;
using System;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// No TableAttribute is applied, so LINQ to SQL uses this type only as the shape of returned
    /// rows, not as a table it can query or update through GetTable. Assigning a property changes
    /// the in-memory object and nothing else.
    /// </summary>
    public class ID_ACRElevatorReadResult
    {
        /// <summary>
        /// Backing field for the only NOT NULL column; it holds 0 from construction until the
        /// mapper or a caller assigns it.
        /// </summary>
        private short _ACR_ID;
        
        /// <summary>
        /// Each nullable field from here down starts as null, and null stands for a SQL NULL in
        /// that column. A row with NULL in a column leaves the matching field null after
        /// materialization.
        /// </summary>
        private System.Nullable<short> _SCP_ID;
        
        private System.Nullable<short> _Mercury_ACR_Index;
        
        private System.Nullable<short> _Reader_Cfg_ID;
        
        private System.Nullable<short> _Pair_ACR_ID;
        
        private System.Nullable<short> _Reader_SIO_ID;
        
        private System.Nullable<short> _Reader_Reader_ID;
        
        private System.Nullable<short> _Strike_SIO_ID;
        
        private System.Nullable<short> _Strike_Output_ID;
        
        /// <summary>
        /// Strike_Min_Time and Strike_Max_Time are stored independently. Nothing in this class
        /// checks that the minimum is not above the maximum, so any caller that relies on that
        /// order must check it itself.
        /// </summary>
        private System.Nullable<short> _Strike_Min_Time;
        
        private System.Nullable<short> _Strike_Max_Time;
        
        private System.Nullable<short> _StrikeMode_ID;
        
        private System.Nullable<short> _Door_SIO_ID;
        
        private System.Nullable<short> _Door_Input_ID;
        
        private System.Nullable<short> _Door_Hold_Open_Time;
        
        /// <summary>
        /// REX0 and REX1 each pair an SIO id with an input id. The class does not require both
        /// halves of a pair to be present, so one half may be null while the other has a value.
        /// </summary>
        private System.Nullable<short> _REX0_SIO_ID;
        
        private System.Nullable<short> _REX0_Input_ID;
        
        private System.Nullable<short> _REX1_SIO_ID;
        
        private System.Nullable<short> _REX1_Input_ID;
        
        private System.Nullable<short> _Alt_Reader_SIO_ID;
        
        private System.Nullable<short> _Alt_Reader_Reader_ID;
        
        private System.Nullable<short> _Alt_Reader_Cfg_ID;
        
        /// <summary>
        /// Kept as a signed short even if callers read it as flags, so a value with bit 15 set,
        /// such as 0x8000, reads back as -32768.
        /// </summary>
        private System.Nullable<short> _CDFormatFlag;
        
        private System.Nullable<short> _Anti_Passback_Mode_ID;
        
        private System.Nullable<short> _Anti_Passback_Area_In_ID;
        
        private System.Nullable<short> _Anti_Passback_Area_to_ID;
        
        /// <summary>
        /// Bit tests on this nullable field need care. The expression (AcrControlFlags &amp; 4) !=
        /// 0 is true when the column was NULL, because the lifted &amp; yields null and the lifted
        /// != returns true for null versus 0. Calling GetValueOrDefault() first makes NULL behave
        /// as 0.
        /// </summary>
        private System.Nullable<short> _AcrControlFlags;
        
        private System.Nullable<short> _Offline_Mode_ID;
        
        private System.Nullable<short> _Default_Mode_ID;
        
        private System.Nullable<short> _LEDMode_ID;
        
        private System.Nullable<short> _Pre_Held_Open_Alarm;
        
        private System.Nullable<short> _Anti_Passback_Delay;
        
        private System.Nullable<short> _ADA_Door_Strike_Time;
        
        private System.Nullable<short> _ADA_Door_Hold_Open_Time;
        
        /// <summary>
        /// RexTimeZoneMask and RexTimeZoneMaskLast are separate columns, and no code here keeps
        /// them in step or copies one into the other.
        /// </summary>
        private System.Nullable<short> _RexTimeZoneMask;
        
        private System.Nullable<short> _RexTimeZoneMaskLast;
        
        /// <summary>
        /// LINQ to SQL needs a parameterless constructor to materialize rows. Because the body is
        /// empty, every field starts at its default: 0 for ACR_ID and null for the rest.
        /// </summary>
        public ID_ACRElevatorReadResult()
        {
        }
        
        /// <summary>
        /// Storage makes LINQ to SQL read and write _ACR_ID directly, so logic added to this setter
        /// would not run while rows are loaded. The plain short type matches the NOT NULL DbType,
        /// and a NULL arriving in this column raises an error during materialization instead of
        /// becoming 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ACR_ID", DbType="SmallInt NOT NULL")]
        public short ACR_ID
        {
            get
            {
                return this._ACR_ID;
            }
            // The inequality check only skips a redundant assignment. The class raises no change
            // notification, so an equal write and an unequal write end in the same state.
            set
            {
                if ((this._ACR_ID != value))
                {
                    this._ACR_ID = value;
                }
            }
        }
        
        /// <summary>
        /// SmallInt without NOT NULL maps to short?, so a value is null or lies in -32768 to 32767.
        /// No range check is applied beyond what the type itself enforces.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            // Comparison of short? values is lifted. With the field at null and value 5, they are
            // unequal and the field becomes 5. With both null, they are equal and the write is
            // skipped. Either way the field ends holding value.
            set
            {
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ACR_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_ACR_Index
        {
            get
            {
                return this._Mercury_ACR_Index;
            }
            set
            {
                if ((this._Mercury_ACR_Index != value))
                {
                    this._Mercury_ACR_Index = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_Cfg_ID", DbType="SmallInt")]
        public System.Nullable<short> Reader_Cfg_ID
        {
            get
            {
                return this._Reader_Cfg_ID;
            }
            set
            {
                if ((this._Reader_Cfg_ID != value))
                {
                    this._Reader_Cfg_ID = value;
                }
            }
        }
        
        /// <summary>
        /// Holds another ACR id as a raw number. The class does not link it to any other instance
        /// and does not check that it differs from ACR_ID.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Pair_ACR_ID", DbType="SmallInt")]
        public System.Nullable<short> Pair_ACR_ID
        {
            get
            {
                return this._Pair_ACR_ID;
            }
            set
            {
                if ((this._Pair_ACR_ID != value))
                {
                    this._Pair_ACR_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_SIO_ID", DbType="SmallInt")]
        public System.Nullable<short> Reader_SIO_ID
        {
            get
            {
                return this._Reader_SIO_ID;
            }
            set
            {
                if ((this._Reader_SIO_ID != value))
                {
                    this._Reader_SIO_ID = value;
                }
            }
        }
        
        /// <summary>
        /// The setter compares only against this property's own field, so assigning it never
        /// touches Reader_SIO_ID or Reader_Cfg_ID.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_Reader_ID", DbType="SmallInt")]
        public System.Nullable<short> Reader_Reader_ID
        {
            get
            {
                return this._Reader_Reader_ID;
            }
            set
            {
                if ((this._Reader_Reader_ID != value))
                {
                    this._Reader_Reader_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_SIO_ID", DbType="SmallInt")]
        public System.Nullable<short> Strike_SIO_ID
        {
            get
            {
                return this._Strike_SIO_ID;
            }
            set
            {
                if ((this._Strike_SIO_ID != value))
                {
                    this._Strike_SIO_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Output_ID", DbType="SmallInt")]
        public System.Nullable<short> Strike_Output_ID
        {
            get
            {
                return this._Strike_Output_ID;
            }
            set
            {
                if ((this._Strike_Output_ID != value))
                {
                    this._Strike_Output_ID = value;
                }
            }
        }
        
        /// <summary>
        /// Returned exactly as stored, with no unit conversion. Whatever number the column holds is
        /// what the caller gets.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Min_Time", DbType="SmallInt")]
        public System.Nullable<short> Strike_Min_Time
        {
            get
            {
                return this._Strike_Min_Time;
            }
            set
            {
                if ((this._Strike_Min_Time != value))
                {
                    this._Strike_Min_Time = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Max_Time", DbType="SmallInt")]
        public System.Nullable<short> Strike_Max_Time
        {
            get
            {
                return this._Strike_Max_Time;
            }
            set
            {
                if ((this._Strike_Max_Time != value))
                {
                    this._Strike_Max_Time = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StrikeMode_ID", DbType="SmallInt")]
        public System.Nullable<short> StrikeMode_ID
        {
            get
            {
                return this._StrikeMode_ID;
            }
            set
            {
                if ((this._StrikeMode_ID != value))
                {
                    this._StrikeMode_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_SIO_ID", DbType="SmallInt")]
        public System.Nullable<short> Door_SIO_ID
        {
            get
            {
                return this._Door_SIO_ID;
            }
            set
            {
                if ((this._Door_SIO_ID != value))
                {
                    this._Door_SIO_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_Input_ID", DbType="SmallInt")]
        public System.Nullable<short> Door_Input_ID
        {
            get
            {
                return this._Door_Input_ID;
            }
            set
            {
                if ((this._Door_Input_ID != value))
                {
                    this._Door_Input_ID = value;
                }
            }
        }
        
        /// <summary>
        /// Like the strike times, this hold-open time is passed through unchanged. A null here
        /// means the column was NULL, not that the time is zero.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_Hold_Open_Time", DbType="SmallInt")]
        public System.Nullable<short> Door_Hold_Open_Time
        {
            get
            {
                return this._Door_Hold_Open_Time;
            }
            set
            {
                if ((this._Door_Hold_Open_Time != value))
                {
                    this._Door_Hold_Open_Time = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX0_SIO_ID", DbType="SmallInt")]
        public System.Nullable<short> REX0_SIO_ID
        {
            get
            {
                return this._REX0_SIO_ID;
            }
            set
            {
                if ((this._REX0_SIO_ID != value))
                {
                    this._REX0_SIO_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX0_Input_ID", DbType="SmallInt")]
        public System.Nullable<short> REX0_Input_ID
        {
            get
            {
                return this._REX0_Input_ID;
            }
            set
            {
                if ((this._REX0_Input_ID != value))
                {
                    this._REX0_Input_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX1_SIO_ID", DbType="SmallInt")]
        public System.Nullable<short> REX1_SIO_ID
        {
            get
            {
                return this._REX1_SIO_ID;
            }
            set
            {
                if ((this._REX1_SIO_ID != value))
                {
                    this._REX1_SIO_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX1_Input_ID", DbType="SmallInt")]
        public System.Nullable<short> REX1_Input_ID
        {
            get
            {
                return this._REX1_Input_ID;
            }
            set
            {
                if ((this._REX1_Input_ID != value))
                {
                    this._REX1_Input_ID = value;
                }
            }
        }
        
        /// <summary>
        /// The alternate reader's SIO, reader and cfg ids are three separate nullable columns, so a
        /// partial set, such as only Alt_Reader_SIO_ID filled, can be represented and is not
        /// rejected.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_SIO_ID", DbType="SmallInt")]
        public System.Nullable<short> Alt_Reader_SIO_ID
        {
            get
            {
                return this._Alt_Reader_SIO_ID;
            }
            set
            {
                if ((this._Alt_Reader_SIO_ID != value))
                {
                    this._Alt_Reader_SIO_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_Reader_ID", DbType="SmallInt")]
        public System.Nullable<short> Alt_Reader_Reader_ID
        {
            get
            {
                return this._Alt_Reader_Reader_ID;
            }
            set
            {
                if ((this._Alt_Reader_Reader_ID != value))
                {
                    this._Alt_Reader_Reader_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_Cfg_ID", DbType="SmallInt")]
        public System.Nullable<short> Alt_Reader_Cfg_ID
        {
            get
            {
                return this._Alt_Reader_Cfg_ID;
            }
            set
            {
                if ((this._Alt_Reader_Cfg_ID != value))
                {
                    this._Alt_Reader_Cfg_ID = value;
                }
            }
        }
        
        /// <summary>
        /// Exposes the raw SmallInt. The sign caveat noted on its field applies when callers test
        /// individual bits.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CDFormatFlag", DbType="SmallInt")]
        public System.Nullable<short> CDFormatFlag
        {
            get
            {
                return this._CDFormatFlag;
            }
            set
            {
                if ((this._CDFormatFlag != value))
                {
                    this._CDFormatFlag = value;
                }
            }
        }
        
        /// <summary>
        /// The mode id, area-in id and area-to id arrive as three independent columns, and no
        /// combination of them is checked here.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Mode_ID", DbType="SmallInt")]
        public System.Nullable<short> Anti_Passback_Mode_ID
        {
            get
            {
                return this._Anti_Passback_Mode_ID;
            }
            set
            {
                if ((this._Anti_Passback_Mode_ID != value))
                {
                    this._Anti_Passback_Mode_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Area_In_ID", DbType="SmallInt")]
        public System.Nullable<short> Anti_Passback_Area_In_ID
        {
            get
            {
                return this._Anti_Passback_Area_In_ID;
            }
            set
            {
                if ((this._Anti_Passback_Area_In_ID != value))
                {
                    this._Anti_Passback_Area_In_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Area_to_ID", DbType="SmallInt")]
        public System.Nullable<short> Anti_Passback_Area_to_ID
        {
            get
            {
                return this._Anti_Passback_Area_to_ID;
            }
            set
            {
                if ((this._Anti_Passback_Area_to_ID != value))
                {
                    this._Anti_Passback_Area_to_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AcrControlFlags", DbType="SmallInt")]
        public System.Nullable<short> AcrControlFlags
        {
            get
            {
                return this._AcrControlFlags;
            }
            set
            {
                if ((this._AcrControlFlags != value))
                {
                    this._AcrControlFlags = value;
                }
            }
        }
        
        /// <summary>
        /// Offline_Mode_ID and Default_Mode_ID are independent. When either is null, the class does
        /// not fall back to the other.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Offline_Mode_ID", DbType="SmallInt")]
        public System.Nullable<short> Offline_Mode_ID
        {
            get
            {
                return this._Offline_Mode_ID;
            }
            set
            {
                if ((this._Offline_Mode_ID != value))
                {
                    this._Offline_Mode_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Default_Mode_ID", DbType="SmallInt")]
        public System.Nullable<short> Default_Mode_ID
        {
            get
            {
                return this._Default_Mode_ID;
            }
            set
            {
                if ((this._Default_Mode_ID != value))
                {
                    this._Default_Mode_ID = value;
                }
            }
        }
        
        /// <summary>
        /// Another raw id column with no lookup. Turning the number into a mode is left entirely to
        /// callers.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LEDMode_ID", DbType="SmallInt")]
        public System.Nullable<short> LEDMode_ID
        {
            get
            {
                return this._LEDMode_ID;
            }
            set
            {
                if ((this._LEDMode_ID != value))
                {
                    this._LEDMode_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Pre_Held_Open_Alarm", DbType="SmallInt")]
        public System.Nullable<short> Pre_Held_Open_Alarm
        {
            get
            {
                return this._Pre_Held_Open_Alarm;
            }
            set
            {
                if ((this._Pre_Held_Open_Alarm != value))
                {
                    this._Pre_Held_Open_Alarm = value;
                }
            }
        }
        
        /// <summary>
        /// A negative value can be stored here, since short is signed and nothing restricts this
        /// delay to zero or above.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Delay", DbType="SmallInt")]
        public System.Nullable<short> Anti_Passback_Delay
        {
            get
            {
                return this._Anti_Passback_Delay;
            }
            set
            {
                if ((this._Anti_Passback_Delay != value))
                {
                    this._Anti_Passback_Delay = value;
                }
            }
        }
        
        /// <summary>
        /// ADA_Door_Strike_Time and ADA_Door_Hold_Open_Time are separate columns from the
        /// Strike_*_Time and Door_Hold_Open_Time values. Nothing here derives one from the other.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ADA_Door_Strike_Time", DbType="SmallInt")]
        public System.Nullable<short> ADA_Door_Strike_Time
        {
            get
            {
                return this._ADA_Door_Strike_Time;
            }
            set
            {
                if ((this._ADA_Door_Strike_Time != value))
                {
                    this._ADA_Door_Strike_Time = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ADA_Door_Hold_Open_Time", DbType="SmallInt")]
        public System.Nullable<short> ADA_Door_Hold_Open_Time
        {
            get
            {
                return this._ADA_Door_Hold_Open_Time;
            }
            set
            {
                if ((this._ADA_Door_Hold_Open_Time != value))
                {
                    this._ADA_Door_Hold_Open_Time = value;
                }
            }
        }
        
        /// <summary>
        /// Same lifted-operator rule as AcrControlFlags: a NULL mask makes (RexTimeZoneMask &amp;
        /// bit) != 0 evaluate to true unless the value is defaulted first.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RexTimeZoneMask", DbType="SmallInt")]
        public System.Nullable<short> RexTimeZoneMask
        {
            get
            {
                return this._RexTimeZoneMask;
            }
            set
            {
                if ((this._RexTimeZoneMask != value))
                {
                    this._RexTimeZoneMask = value;
                }
            }
        }
        
        /// <summary>
        /// As with every property here, a read returns exactly the field. The value last written by
        /// the mapper or the setter is what the next read sees.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RexTimeZoneMaskLast", DbType="SmallInt")]
        public System.Nullable<short> RexTimeZoneMaskLast
        {
            get
            {
                return this._RexTimeZoneMaskLast;
            }
            set
            {
                if ((this._RexTimeZoneMaskLast != value))
                {
                    this._RexTimeZoneMaskLast = value;
                }
            }
        }
    }
}
#pragma warning restore 1591
