/*
 * Holds one row of door and reader settings returned by a query, with one property per column,
 * each mapped by a LINQ to SQL column attribute. Every column is a SQL SmallInt held in a C#
 * short. Only ACR_ID is declared NOT NULL and uses a plain short; every other column uses
 * Nullable<short>, so a database NULL comes through as null rather than zero. Each public property
 * reads and writes its private backing field, and the attribute's Storage name points the mapper
 * at that same field, so rows can be filled without running the setters. The class has no
 * validation or cross-field rules, so any relation between columns is up to the code that reads
 * it.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.Data.SqlClient;
    using System.Data;
    using System.Linq.Expressions;

    using Microsoft.Practices.EnterpriseLibrary.Logging;

    using IDSupervisor.Business;
    using TelmeVan.Premisys;
    using TelmeVan.Premisys.Business;

    //---------------------------------------------------------------------
    public class ID_ACRDoorReadResult
    {
        /// <summary>
        /// Backing field for the only non-nullable column. It starts at 0 when the object is built
        /// with the constructor, so a value of 0 alone cannot tell a default object from a row
        /// whose value really is 0.
        /// </summary>
        private short _ACR_ID;

        /// <summary>
        /// Every field from here down is Nullable&lt;short&gt;, whose default is null. A freshly
        /// constructed object therefore reports all these columns as missing until something
        /// assigns them.
        /// </summary>
        private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _Mercury_ACR_Index;

        private System.Nullable<short> _Reader_Cfg_ID;

        private System.Nullable<short> _Pair_ACR_ID;

        private System.Nullable<short> _Reader_SIO_ID;

        private System.Nullable<short> _Reader_Reader_ID;

        private System.Nullable<short> _Strike_SIO_ID;

        private System.Nullable<short> _Strike_Output_ID;

        private System.Nullable<short> _Strike_Min_Time;

        private System.Nullable<short> _Strike_Max_Time;

        private System.Nullable<short> _StrikeMode_ID;

        private System.Nullable<short> _Door_SIO_ID;

        private System.Nullable<short> _Door_Input_ID;

        private System.Nullable<short> _Door_Hold_Open_Time;

        private System.Nullable<short> _REX0_SIO_ID;

        private System.Nullable<short> _REX0_Input_ID;

        private System.Nullable<short> _REX1_SIO_ID;

        private System.Nullable<short> _REX1_Input_ID;

        private System.Nullable<short> _Alt_Reader_SIO_ID;

        private System.Nullable<short> _Alt_Reader_Reader_ID;

        private System.Nullable<short> _Alt_Reader_Cfg_ID;

        private System.Nullable<short> _CDFormatFlag;

        private System.Nullable<short> _Anti_Passback_Mode_ID;

        private System.Nullable<short> _Anti_Passback_Area_In_ID;

        private System.Nullable<short> _Anti_Passback_Area_to_ID;

        private System.Nullable<short> _AcrControlFlags;

        private System.Nullable<short> _Offline_Mode_ID;

        private System.Nullable<short> _Default_Mode_ID;

        private System.Nullable<short> _LEDMode_ID;

        private System.Nullable<short> _Pre_Held_Open_Alarm;

        private System.Nullable<short> _Anti_Passback_Delay;

        private System.Nullable<short> _ADA_Door_Strike_Time;

        private System.Nullable<short> _ADA_Door_Hold_Open_Time;

        private System.Nullable<short> _RexTimeZoneMask;

        private System.Nullable<short> _RexTimeZoneMaskLast;

        /// <summary>
        /// Public parameterless constructor, which LINQ to SQL needs in order to create result
        /// objects before filling their members. It sets nothing, so the defaults described on the
        /// fields stay in place.
        /// </summary>
        public ID_ACRDoorReadResult()
        {
        }

        /// <summary>
        /// Storage names the private field, so LINQ to SQL assigns _ACR_ID directly when reading
        /// rows, and the setter below runs only when other code sets the property. DbType records
        /// the column as SmallInt NOT NULL, whose range of -32768 to 32767 matches the short type.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ACR_ID", DbType = "SmallInt NOT NULL")]
        public short ACR_ID
        {
            get
            {
                // Returns the field as stored, whether it was filled by the mapper through Storage
                // or by the setter.
                return this._ACR_ID;
            }
            set
            {
                // Writes only when the new value differs. Setting 7 over an existing 7 skips the
                // assignment and leaves the field as it was.
                if ((this._ACR_ID != value))
                {
                    this._ACR_ID = value;
                }
            }
        }

        /// <summary>
        /// Unlike ACR_ID, this DbType has no NOT NULL, which matches the Nullable&lt;short&gt;
        /// property type, so a NULL in the SCP_ID column maps to a null value here.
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
                // The != here is the lifted nullable operator. null != null is false, so assigning
                // null over null skips the write. null != 5 and 5 != null are both true, so
                // changes to or from null are stored.
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_ACR_Index", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Reader_Cfg_ID", DbType = "SmallInt")]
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
        /// Nothing in this class ties Pair_ACR_ID to ACR_ID. It may be null, equal to ACR_ID, or
        /// any other short, and any check on it falls to the callers.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Pair_ACR_ID", DbType = "SmallInt")]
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

        /// <summary>
        /// Reader_SIO_ID and Reader_Reader_ID are separate nullable columns, so a row can carry one
        /// without the other. No member here checks that they are set together.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Reader_SIO_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Reader_Reader_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Strike_SIO_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Strike_Output_ID", DbType = "SmallInt")]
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
        /// Strike_Min_Time and Strike_Max_Time are stored exactly as given. Nothing here requires
        /// the minimum to be at most the maximum, so a row with 10 and 5 loads unchanged.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Strike_Min_Time", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Strike_Max_Time", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_StrikeMode_ID", DbType = "SmallInt")]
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

        /// <summary>
        /// Door_SIO_ID and Door_Input_ID are another independent pair. A null in one does not clear
        /// or block the other.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Door_SIO_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Door_Input_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Door_Hold_Open_Time", DbType = "SmallInt")]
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

        /// <summary>
        /// REX0 and REX1 each hold an SIO id and an input id as independent nullable columns. A row
        /// can set the REX0 columns while leaving all REX1 columns null, or the reverse.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_REX0_SIO_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_REX0_Input_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_REX1_SIO_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_REX1_Input_ID", DbType = "SmallInt")]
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
        /// The three Alt_Reader columns parallel Reader_SIO_ID, Reader_Reader_ID and Reader_Cfg_ID,
        /// but nothing links the two sets or requires them to differ.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Alt_Reader_SIO_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Alt_Reader_Reader_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Alt_Reader_Cfg_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CDFormatFlag", DbType = "SmallInt")]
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
        /// Held as a raw number with no enum or range check. Any short, including a negative one,
        /// passes through unchanged.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Anti_Passback_Mode_ID", DbType = "SmallInt")]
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

        /// <summary>
        /// Anti_Passback_Area_In_ID and Anti_Passback_Area_to_ID are independent columns. This
        /// class accepts them being equal, or either being null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Anti_Passback_Area_In_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Anti_Passback_Area_to_ID", DbType = "SmallInt")]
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

        /// <summary>
        /// Stored as a signed short. If the value is read as bits, a set highest bit makes it
        /// negative: the bit pattern 0x8000 reads back as -32768.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AcrControlFlags", DbType = "SmallInt")]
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
        /// Offline_Mode_ID and Default_Mode_ID are separate columns with no fallback between them.
        /// A null Offline_Mode_ID stays null rather than taking the Default_Mode_ID value.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Offline_Mode_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Default_Mode_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_LEDMode_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Pre_Held_Open_Alarm", DbType = "SmallInt")]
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
        /// Like every column here, it is limited to the SmallInt range, so the largest value it can
        /// hold is 32767.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Anti_Passback_Delay", DbType = "SmallInt")]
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
        /// ADA_Door_Strike_Time and ADA_Door_Hold_Open_Time are columns separate from the strike
        /// times and Door_Hold_Open_Time. This class does not choose between the two sets; it only
        /// carries both.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ADA_Door_Strike_Time", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ADA_Door_Hold_Open_Time", DbType = "SmallInt")]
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
        /// RexTimeZoneMask and RexTimeZoneMaskLast are two separate columns, and nothing here
        /// copies one into the other. Any comparison between them happens in the code that reads
        /// this object.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_RexTimeZoneMask", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_RexTimeZoneMaskLast", DbType = "SmallInt")]
        public System.Nullable<short> RexTimeZoneMaskLast
        {
            get
            {
                return this._RexTimeZoneMaskLast;
            }
            set
            {
                // Uses the same lifted comparison as the other nullable setters. Assigning 3 over
                // null stores it, while assigning null over null leaves the field unchanged.
                if ((this._RexTimeZoneMaskLast != value))
                {
                    this._RexTimeZoneMaskLast = value;
                }
            }
        }
    }
}
