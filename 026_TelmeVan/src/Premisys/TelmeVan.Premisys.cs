/*
 * Defines plain row classes that LINQ to SQL fills from database query results, one class per
 * result shape. Each property carries a ColumnAttribute whose Storage names its private backing
 * field. While loading a row, LINQ to SQL writes straight into that field, so the property setters
 * run only when application code assigns a value. The classes share no state and do not refer to
 * each other. Their setters compare before assigning but raise no change notification, so nothing
 * in these classes tracks edits or sends them back to the database.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System;
    using System.Linq.Expressions;
    
    
    /// <summary>
    /// Holds one row of the next-SIO result. SCP_ID, SIO_ID, Enable and Reverse are NOT NULL
    /// columns held as int, while the type, count, port, channel, address, retry and NumOfSioNext
    /// values may be NULL and are held as int?. No ColumnAttribute here sets Name, so LINQ to SQL
    /// matches each property to the result column of the same name; renaming a property breaks the
    /// mapping for that column.
    /// </summary>
    public class ID_NextSIOReadResult
    {
        
        /// <summary>
        /// Backing field for SCP_ID, which LINQ to SQL writes directly through Storage. Until a row
        /// is loaded it holds 0, which cannot be told apart from a real key of 0.
        /// </summary>
        private int _SCP_ID;
        
        private int _SIO_ID;
        
        /// <summary>
        /// Nullable because the column allows NULL: null here means the row had no value, which is
        /// different from 0. Check HasValue before reading Value, since Value on a null throws
        /// InvalidOperationException.
        /// </summary>
        private System.Nullable<int> _SIOType_ID;
        
        private System.Nullable<int> _InputCnt;
        
        private System.Nullable<int> _OutputCnt;
        
        private System.Nullable<int> _ReaderCnt;
        
        /// <summary>
        /// Enable is a NOT NULL Int, not a Bit, so it arrives as a number. Nothing here turns it
        /// into true or false; any test of it is a numeric comparison made by the caller.
        /// </summary>
        private int _Enable;
        
        private System.Nullable<int> _Port;
        
        private System.Nullable<int> _Channel_out;
        
        private System.Nullable<int> _Channel_In;
        
        private System.Nullable<int> _PhysicalAddress;
        
        private System.Nullable<int> _MaxSIORetryCount;
        
        /// <summary>
        /// The three NumOfSioNext fields are separate nullable ints, and each may be null on its
        /// own. For example, a row can carry NumOfSioNextIn = 2 while NumOfSioNextOut is null.
        /// </summary>
        private System.Nullable<int> _NumOfSioNextIn;
        
        private System.Nullable<int> _NumOfSioNextOut;
        
        private System.Nullable<int> _NumOfSioNextRdr;
        
        /// <summary>
        /// Reverse follows the same pattern as Enable: a NOT NULL Int held as an int with default
        /// 0, not as a bool.
        /// </summary>
        private int _Reverse;
        
        /// <summary>
        /// Name and Description are NVarChar(255) columns without NOT NULL, so either may be null
        /// when the row has no text.
        /// </summary>
        private string _Name;
        
        private string _Description;
        
        /// <summary>
        /// LINQ to SQL creates the object through this parameterless constructor and then fills the
        /// Storage fields. Until that happens, every field stays at its default of 0 or null.
        /// </summary>
        public ID_NextSIOReadResult()
        {
        }
        
        /// <summary>
        /// Because Storage names _SCP_ID, LINQ to SQL reads and writes that field directly. The
        /// setter below runs only for assignments made in application code, never while rows are
        /// loaded.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="Int NOT NULL")]
        public int SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                // Assigns only when the value differs. For an int, writing an equal value would
                // leave the same field content, and no event or flag is raised either way.
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="Int NOT NULL")]
        public int SIO_ID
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIOType_ID", DbType="Int")]
        public System.Nullable<int> SIOType_ID
        {
            get
            {
                return this._SIOType_ID;
            }
            set
            {
                // For int? the != operator is lifted. Null against null compares equal and skips
                // the write. Null against 3, or 3 against null, compares unequal and stores the
                // new value. 3 against 3 skips it. So assigning null clears a value that was set.
                if ((this._SIOType_ID != value))
                {
                    this._SIOType_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InputCnt", DbType="Int")]
        public System.Nullable<int> InputCnt
        {
            get
            {
                return this._InputCnt;
            }
            set
            {
                if ((this._InputCnt != value))
                {
                    this._InputCnt = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OutputCnt", DbType="Int")]
        public System.Nullable<int> OutputCnt
        {
            get
            {
                return this._OutputCnt;
            }
            set
            {
                if ((this._OutputCnt != value))
                {
                    this._OutputCnt = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReaderCnt", DbType="Int")]
        public System.Nullable<int> ReaderCnt
        {
            get
            {
                return this._ReaderCnt;
            }
            set
            {
                if ((this._ReaderCnt != value))
                {
                    this._ReaderCnt = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enable", DbType="Int NOT NULL")]
        public int Enable
        {
            get
            {
                return this._Enable;
            }
            set
            {
                if ((this._Enable != value))
                {
                    this._Enable = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Port", DbType="Int")]
        public System.Nullable<int> Port
        {
            get
            {
                return this._Port;
            }
            set
            {
                // Port is an int? here, while ID_SCPChannelReadResult keeps Port as a NOT NULL
                // short. Moving a value from this class to that one needs a HasValue check and a
                // cast.
                if ((this._Port != value))
                {
                    this._Port = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_out", DbType="Int")]
        public System.Nullable<int> Channel_out
        {
            get
            {
                return this._Channel_out;
            }
            set
            {
                if ((this._Channel_out != value))
                {
                    this._Channel_out = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_In", DbType="Int")]
        public System.Nullable<int> Channel_In
        {
            get
            {
                return this._Channel_In;
            }
            set
            {
                if ((this._Channel_In != value))
                {
                    this._Channel_In = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PhysicalAddress", DbType="Int")]
        public System.Nullable<int> PhysicalAddress
        {
            get
            {
                return this._PhysicalAddress;
            }
            set
            {
                if ((this._PhysicalAddress != value))
                {
                    this._PhysicalAddress = value;
                }
            }
        }
        
        /// <summary>
        /// No range is checked on assignment, so a zero or negative retry count is stored just as
        /// given.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxSIORetryCount", DbType="Int")]
        public System.Nullable<int> MaxSIORetryCount
        {
            get
            {
                return this._MaxSIORetryCount;
            }
            set
            {
                if ((this._MaxSIORetryCount != value))
                {
                    this._MaxSIORetryCount = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextIn", DbType="Int")]
        public System.Nullable<int> NumOfSioNextIn
        {
            get
            {
                return this._NumOfSioNextIn;
            }
            set
            {
                if ((this._NumOfSioNextIn != value))
                {
                    this._NumOfSioNextIn = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextOut", DbType="Int")]
        public System.Nullable<int> NumOfSioNextOut
        {
            get
            {
                return this._NumOfSioNextOut;
            }
            set
            {
                if ((this._NumOfSioNextOut != value))
                {
                    this._NumOfSioNextOut = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextRdr", DbType="Int")]
        public System.Nullable<int> NumOfSioNextRdr
        {
            get
            {
                return this._NumOfSioNextRdr;
            }
            set
            {
                if ((this._NumOfSioNextRdr != value))
                {
                    this._NumOfSioNextRdr = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reverse", DbType="Int NOT NULL")]
        public int Reverse
        {
            get
            {
                return this._Reverse;
            }
            set
            {
                if ((this._Reverse != value))
                {
                    this._Reverse = value;
                }
            }
        }
        
        /// <summary>
        /// The NVarChar(255) in DbType describes the column only. The setter does not measure the
        /// string, so a 300-character name is kept whole in the field.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                // String != compares contents ordinally, not references. Assigning an equal string
                // held in another instance keeps the old reference, while null and any non-null
                // string count as different.
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
    /// Holds one output row, with every SmallInt column mapped to short. Here SIO_ID is NOT NULL
    /// while SCP_ID may be null, and both are shorts rather than the ints of ID_NextSIOReadResult.
    /// Matching rows across the two classes therefore needs a widening from short plus a HasValue
    /// check on SCP_ID.
    /// </summary>
    public class ID_OutputReadResult
    {
        
        /// <summary>
        /// A short holds -32768 to 32767, and code assigning an int must cast. Under unchecked
        /// arithmetic, (short)40000 becomes -25536 instead of failing, so a value above 32767 does
        /// not survive the cast into these fields.
        /// </summary>
        private short _Output_ID;
        
        private short _SIO_ID;
        
        private System.Nullable<short> _SCP_ID;
        
        /// <summary>
        /// NOT NULL index column held as a short. A fresh instance reports index 0 until a row is
        /// loaded or the property is set.
        /// </summary>
        private short _Mercury_Output_Index;
        
        /// <summary>
        /// RelayMode_ID is a nullable SmallInt; null means the row named no relay mode.
        /// </summary>
        private System.Nullable<short> _RelayMode_ID;
        
        public ID_OutputReadResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Output_ID", DbType="SmallInt NOT NULL")]
        public short Output_ID
        {
            get
            {
                return this._Output_ID;
            }
            set
            {
                if ((this._Output_ID != value))
                {
                    this._Output_ID = value;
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                // Lifted comparison on short?: two equal non-null values, or two nulls, skip the
                // write, and any other pair stores the new value.
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Output_Index", DbType="SmallInt NOT NULL")]
        public short Mercury_Output_Index
        {
            get
            {
                return this._Mercury_Output_Index;
            }
            set
            {
                if ((this._Mercury_Output_Index != value))
                {
                    this._Mercury_Output_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RelayMode_ID", DbType="SmallInt")]
        public System.Nullable<short> RelayMode_ID
        {
            get
            {
                return this._RelayMode_ID;
            }
            set
            {
                if ((this._RelayMode_ID != value))
                {
                    this._RelayMode_ID = value;
                }
            }
        }
    }

    /// <summary>
    /// Holds one photo adjustment row: an id, a name and ten NOT NULL int settings. The setters
    /// accept any int with no range check or clamping, so a Contrast of -500 or a Rotation of 1000
    /// is kept exactly as given.
    /// </summary>
    public class ID_PhotoAdjustmentReadResult
    {
        
        private int _Adjustment_ID;
        
        /// <summary>
        /// Name is the only string column in this class, and the only mapping here marked
        /// CanBeNull=false.
        /// </summary>
        private string _Name;
        
        private int _Contrast;
        
        private int _Brightness;
        
        private int _Saturation;
        
        private int _Hue;
        
        private int _Sharpness;
        
        private int _Gamma;
        
        private int _Rotation;
        
        private int _RedChannel;
        
        private int _GreenChannel;
        
        private int _BlueChannel;
        
        public ID_PhotoAdjustmentReadResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Adjustment_ID", DbType="Int NOT NULL")]
        public int Adjustment_ID
        {
            get
            {
                return this._Adjustment_ID;
            }
            set
            {
                if ((this._Adjustment_ID != value))
                {
                    this._Adjustment_ID = value;
                }
            }
        }
        
        /// <summary>
        /// CanBeNull=false tells LINQ to SQL the column yields no NULL. The setter still accepts
        /// null, so that rule lives in the mapping alone, and an instance built in code can carry a
        /// null Name.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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
        /// Each adjustment setting is a plain int copied from its column with no conversion or
        /// scaling. What the numbers mean is left to the caller.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Contrast", DbType="Int NOT NULL")]
        public int Contrast
        {
            get
            {
                return this._Contrast;
            }
            set
            {
                if ((this._Contrast != value))
                {
                    this._Contrast = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Brightness", DbType="Int NOT NULL")]
        public int Brightness
        {
            get
            {
                return this._Brightness;
            }
            set
            {
                if ((this._Brightness != value))
                {
                    this._Brightness = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Saturation", DbType="Int NOT NULL")]
        public int Saturation
        {
            get
            {
                return this._Saturation;
            }
            set
            {
                if ((this._Saturation != value))
                {
                    this._Saturation = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Hue", DbType="Int NOT NULL")]
        public int Hue
        {
            get
            {
                return this._Hue;
            }
            set
            {
                if ((this._Hue != value))
                {
                    this._Hue = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Sharpness", DbType="Int NOT NULL")]
        public int Sharpness
        {
            get
            {
                return this._Sharpness;
            }
            set
            {
                if ((this._Sharpness != value))
                {
                    this._Sharpness = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Gamma", DbType="Int NOT NULL")]
        public int Gamma
        {
            get
            {
                return this._Gamma;
            }
            set
            {
                if ((this._Gamma != value))
                {
                    this._Gamma = value;
                }
            }
        }
        
        /// <summary>
        /// Rotation is stored as the raw column int; nothing here brings it into any range.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Rotation", DbType="Int NOT NULL")]
        public int Rotation
        {
            get
            {
                return this._Rotation;
            }
            set
            {
                if ((this._Rotation != value))
                {
                    this._Rotation = value;
                }
            }
        }
        
        /// <summary>
        /// The three channel values are independent fields, so setting one never touches the
        /// others.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RedChannel", DbType="Int NOT NULL")]
        public int RedChannel
        {
            get
            {
                return this._RedChannel;
            }
            set
            {
                if ((this._RedChannel != value))
                {
                    this._RedChannel = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GreenChannel", DbType="Int NOT NULL")]
        public int GreenChannel
        {
            get
            {
                return this._GreenChannel;
            }
            set
            {
                if ((this._GreenChannel != value))
                {
                    this._GreenChannel = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BlueChannel", DbType="Int NOT NULL")]
        public int BlueChannel
        {
            get
            {
                return this._BlueChannel;
            }
            set
            {
                if ((this._BlueChannel != value))
                {
                    this._BlueChannel = value;
                }
            }
        }
    }

    /// <summary>
    /// Holds one priority level lookup row. Its Name column is NVarChar(50), narrower than the 255
    /// used for Name in most other classes here, while Description stays at 255. Neither length is
    /// checked on assignment.
    /// </summary>
    public class ID_PriorityLevelLookupResult
    {
        
        /// <summary>
        /// NOT NULL Int key; an instance made in code without loading starts at 0.
        /// </summary>
        private int _PriorityLevel_ID;
        
        private string _Name;
        
        private string _Description;
        
        public ID_PriorityLevelLookupResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PriorityLevel_ID", DbType="Int NOT NULL")]
        public int PriorityLevel_ID
        {
            get
            {
                return this._PriorityLevel_ID;
            }
            set
            {
                if ((this._PriorityLevel_ID != value))
                {
                    this._PriorityLevel_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
    /// Holds one reader row in the same SmallInt shape as ID_OutputReadResult. Reader_ID, SIO_ID
    /// and the reader index are NOT NULL shorts, while SCP_ID and the mode and format columns may
    /// be null.
    /// </summary>
    public class ID_ReaderReadResult
    {
        
        private short _Reader_ID;
        
        private short _SIO_ID;
        
        private System.Nullable<short> _SCP_ID;
        
        private short _Mercury_Reader_Index;
        
        private System.Nullable<short> _KeypadMode_ID;
        
        private System.Nullable<short> _LEDDriveMode_ID;
        
        /// <summary>
        /// CardDataFormatFlags is kept as the raw nullable short, and the class does no bit
        /// handling. Callers test or combine bits themselves after checking HasValue.
        /// </summary>
        private System.Nullable<short> _CardDataFormatFlags;
        
        public ID_ReaderReadResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_ID", DbType="SmallInt NOT NULL")]
        public short Reader_ID
        {
            get
            {
                return this._Reader_ID;
            }
            set
            {
                if ((this._Reader_ID != value))
                {
                    this._Reader_ID = value;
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Reader_Index", DbType="SmallInt NOT NULL")]
        public short Mercury_Reader_Index
        {
            get
            {
                return this._Mercury_Reader_Index;
            }
            set
            {
                if ((this._Mercury_Reader_Index != value))
                {
                    this._Mercury_Reader_Index = value;
                }
            }
        }
        
        /// <summary>
        /// KeypadMode_ID and LEDDriveMode_ID are nullable independently; null means the row carried
        /// no value for that mode.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_KeypadMode_ID", DbType="SmallInt")]
        public System.Nullable<short> KeypadMode_ID
        {
            get
            {
                return this._KeypadMode_ID;
            }
            set
            {
                if ((this._KeypadMode_ID != value))
                {
                    this._KeypadMode_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LEDDriveMode_ID", DbType="SmallInt")]
        public System.Nullable<short> LEDDriveMode_ID
        {
            get
            {
                return this._LEDDriveMode_ID;
            }
            set
            {
                if ((this._LEDDriveMode_ID != value))
                {
                    this._LEDDriveMode_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardDataFormatFlags", DbType="SmallInt")]
        public System.Nullable<short> CardDataFormatFlags
        {
            get
            {
                return this._CardDataFormatFlags;
            }
            set
            {
                if ((this._CardDataFormatFlags != value))
                {
                    this._CardDataFormatFlags = value;
                }
            }
        }
    }
    
    /// <summary>
    /// Holds one panel row from the lookup of panels for an area. Unlike ID_SCPLookupResult, whose
    /// SCP_ID is a NOT NULL short, SCP_ID here is a nullable int, so a row can come back with no
    /// panel id. Code that treats both as the same key needs a HasValue check and a narrowing cast.
    /// </summary>
    public class ID_SCPAccessAreaLookupPanelsForAreaResult
    {
        
        private System.Nullable<int> _SCP_ID;
        
        private string _Name;
        
        private string _Description;
        
        public ID_SCPAccessAreaLookupPanelsForAreaResult()
        {
        }
        
        /// <summary>
        /// An Int column without NOT NULL, hence int?. Handle null before converting to short,
        /// since an explicit cast of a null int? to short throws InvalidOperationException.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="Int")]
        public System.Nullable<int> SCP_ID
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
    /// Holds one action type lookup row: a SmallInt id with its name and description. It has the
    /// same columns as ID_SCPActionTypeReadResult except Enabled. The two are unrelated types, so
    /// an instance of one cannot be assigned to a variable of the other.
    /// </summary>
    public class ID_SCPActionTypeLookupResult
    {
        /// <summary>
        /// NOT NULL SmallInt key held as a short, with default 0.
        /// </summary>
        private short _SCPActionType_ID;

        private string _TypeName;

        private string _TypeDescription;

        public ID_SCPActionTypeLookupResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCPActionType_ID", DbType = "SmallInt NOT NULL")]
        public short SCPActionType_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TypeName", DbType = "NVarChar(50)")]
        public string TypeName
        {
            get
            {
                return this._TypeName;
            }
            set
            {
                if ((this._TypeName != value))
                {
                    this._TypeName = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TypeDescription", DbType = "NVarChar(255)")]
        public string TypeDescription
        {
            get
            {
                return this._TypeDescription;
            }
            set
            {
                if ((this._TypeDescription != value))
                {
                    this._TypeDescription = value;
                }
            }
        }
    }

    /// <summary>
    /// Holds one action type read row, which adds Enabled, mapped from a Bit, to the lookup
    /// columns.
    /// </summary>
    public class ID_SCPActionTypeReadResult
    {
        
        private short _SCPActionType_ID;
        
        private bool _Enabled;
        
        private string _TypeName;
        
        private string _TypeDescription;
        
        public ID_SCPActionTypeReadResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPActionType_ID", DbType="SmallInt NOT NULL")]
        public short SCPActionType_ID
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
        /// Bit NOT NULL maps to bool, so Enabled is true or false and never null. This differs from
        /// the int Enable of ID_NextSIOReadResult, which arrives as a number.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enabled", DbType="Bit NOT NULL")]
        public bool Enabled
        {
            get
            {
                return this._Enabled;
            }
            set
            {
                if ((this._Enabled != value))
                {
                    this._Enabled = value;
                }
            }
        }
        
        /// <summary>
        /// TypeName is NVarChar(50) in both action type classes, and neither setter checks the
        /// length.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeName", DbType="NVarChar(50)")]
        public string TypeName
        {
            get
            {
                return this._TypeName;
            }
            set
            {
                if ((this._TypeName != value))
                {
                    this._TypeName = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeDescription", DbType="NVarChar(255)")]
        public string TypeDescription
        {
            get
            {
                return this._TypeDescription;
            }
            set
            {
                if ((this._TypeDescription != value))
                {
                    this._TypeDescription = value;
                }
            }
        }
    }
    
    /// <summary>
    /// Holds one channel row in which every column is NOT NULL. The four shorts default to 0 and TR
    /// to null until a row is loaded, and no property here is nullable.
    /// </summary>
    public class ID_SCPChannelReadResult
    {
        
        private short _SCPType_ID;
        
        private short _Port;
        
        private short _SIODriver;
        
        private short _SCPChannel_ID;
        
        private string _TR;

        public ID_SCPChannelReadResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPType_ID", DbType="SmallInt NOT NULL")]
        public short SCPType_ID
        {
            get
            {
                return this._SCPType_ID;
            }
            set
            {
                if ((this._SCPType_ID != value))
                {
                    this._SCPType_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Port", DbType="SmallInt NOT NULL")]
        public short Port
        {
            get
            {
                return this._Port;
            }
            set
            {
                if ((this._Port != value))
                {
                    this._Port = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIODriver", DbType="SmallInt NOT NULL")]
        public short SIODriver
        {
            get
            {
                return this._SIODriver;
            }
            set
            {
                if ((this._SIODriver != value))
                {
                    this._SIODriver = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPChannel_ID", DbType="SmallInt NOT NULL")]
        public short SCPChannel_ID
        {
            get
            {
                return this._SCPChannel_ID;
            }
            set
            {
                if ((this._SCPChannel_ID != value))
                {
                    this._SCPChannel_ID = value;
                }
            }
        }

        /// <summary>
        /// As with Name in ID_PhotoAdjustmentReadResult, CanBeNull=false is a mapping rule only;
        /// the setter below still stores a null if one is assigned.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TR", DbType = "NVarChar(50) NOT NULL", CanBeNull = false)]
        public string TR
        {
            get
            {
                return this._TR;
            }
            set
            {
                if ((this._TR != value))
                {
                    this._TR = value;
                }
            }
        }
    }
    
    /// <summary>
    /// Holds one panel lookup row keyed by a NOT NULL SmallInt SCP_ID, with optional Name and
    /// Description. It has the same three-column shape as ID_SCPMemoryLookupResult and
    /// ID_PriorityLevelLookupResult, but with a short key and 255-character text columns.
    /// </summary>
    public class ID_SCPLookupResult
    {
        private short _SCP_ID;

        private string _Name;

        private string _Description;

        public ID_SCPLookupResult()
        {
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

        /// <summary>
        /// Name may be null for a panel stored without one, so code that displays it needs a null
        /// check.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Name", DbType = "NVarChar(255)")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Description", DbType = "NVarChar(255)")]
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
    /// Holds one memory lookup row with the same shape as ID_SCPLookupResult: a NOT NULL short
    /// Memory_ID plus nullable Name and Description of up to 255 characters.
    /// </summary>
    public class ID_SCPMemoryLookupResult
    {
        
        private short _Memory_ID;
        
        private string _Name;
        
        private string _Description;
        
        public ID_SCPMemoryLookupResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Memory_ID", DbType="SmallInt NOT NULL")]
        public short Memory_ID
        {
            get
            {
                return this._Memory_ID;
            }
            set
            {
                // Equal short values skip the assignment. A fresh instance keeps Memory_ID at 0
                // until it is loaded or set.
                if ((this._Memory_ID != value))
                {
                    this._Memory_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
}
