/*
 * Holds rows returned by database reads as plain objects that LINQ to SQL fills in column by
 * column. Each class pairs private fields with public properties. The ColumnAttribute on each
 * property names its field in the Storage value, so materialization writes the field directly
 * while caller code goes through the setter. Every setter assigns only when the new value differs
 * from the stored one, and nothing else happens on assignment, so there is no change tracking or
 * notification. The classes share no base type and no state, and each instance is an independent
 * row that a caller may read or overwrite freely.
 */
namespace TelmeVan.Premisys
{
    /// <summary>
    /// One row with an integer key, a required host string and an optional description.
    /// </summary>
    public class ID_ServicesServerReadResult
    {
        /// <summary>
        /// Backing store named in the Storage value below. LINQ to SQL writes here directly, so the
        /// setter's guard does not run while a row is being materialized.
        /// </summary>
        private int _ServicesServer_ID;

        private string _Host;

        private string _Description;

        /// <summary>
        /// Leaves every field at its default, 0 for the int and null for both strings. LINQ to SQL
        /// needs a public parameterless constructor to create the instance before it fills the
        /// fields.
        /// </summary>
        public ID_ServicesServerReadResult()
        {
        }

        /// <summary>
        /// Int NOT NULL maps to a non-nullable int, so a row can never yield null here, and the
        /// full Int32 range fits without conversion.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServer_ID", DbType="Int NOT NULL")]
        public int ServicesServer_ID
        {
            get
            {
                return this._ServicesServer_ID;
            }
            set
            {
                // The inequality guard skips assigning an equal value. The setter has no other
                // side effect, so the result is the same as assigning unconditionally.
                if ((this._ServicesServer_ID != value))
                {
                    this._ServicesServer_ID = value;
                }
            }
        }

        /// <summary>
        /// NOT NULL with CanBeNull=false declares Host as required to the mapping. The C# setter
        /// still accepts null and any length, and the NVarChar(100) limit is not checked on
        /// assignment.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Host", DbType="NVarChar(100) NOT NULL", CanBeNull=false)]
        public string Host
        {
            get
            {
                return this._Host;
            }
            set
            {
                // String != compares by value, so assigning a distinct but equal string keeps the
                // existing reference. For example, if "a" is stored and another "a" built at
                // runtime is assigned, the original instance stays in the field.
                if ((this._Host != value))
                {
                    this._Host = value;
                }
            }
        }

        /// <summary>
        /// Unlike Host, this column has neither NOT NULL nor CanBeNull=false, so null is an
        /// ordinary value for Description coming from the database.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(100)")]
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
    /// Row with its own key, two further integer IDs and a three-state Enabled flag. The two other
    /// IDs hold whatever the row holds, and nothing here checks that they match a key in
    /// ID_ServicesSpecReadResult or ID_ServicesServerReadResult.
    /// </summary>
    public class ID_ServicesServerServicesReadResult
    {
        private int _ServicesServerServices_ID;

        private int _ServicesSpec_ID;

        private int _ServicesServer_ID;

        private System.Nullable<bool> _Enabled;

        public ID_ServicesServerServicesReadResult()
        {
        }

        /// <summary>
        /// Each of the three Int NOT NULL columns maps to plain int, so a fresh instance reads 0
        /// for all of them until filled.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServerServices_ID", DbType="Int NOT NULL")]
        public int ServicesServerServices_ID
        {
            get
            {
                return this._ServicesServerServices_ID;
            }
            set
            {
                if ((this._ServicesServerServices_ID != value))
                {
                    this._ServicesServerServices_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesSpec_ID", DbType="Int NOT NULL")]
        public int ServicesSpec_ID
        {
            get
            {
                return this._ServicesSpec_ID;
            }
            set
            {
                if ((this._ServicesSpec_ID != value))
                {
                    this._ServicesSpec_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServer_ID", DbType="Int NOT NULL")]
        public int ServicesServer_ID
        {
            get
            {
                return this._ServicesServer_ID;
            }
            set
            {
                if ((this._ServicesServer_ID != value))
                {
                    this._ServicesServer_ID = value;
                }
            }
        }

        /// <summary>
        /// A Bit column without NOT NULL maps to Nullable&lt;bool&gt;. This is the only three-state
        /// flag in the file, whereas Enable and Reverse in ID_SIOReadResult are plain bool.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enabled", DbType="Bit")]
        public System.Nullable<bool> Enabled
        {
            // The getter returns null when the column was null. For a null value, Enabled == true
            // evaluates to false and Enabled.GetValueOrDefault() gives false, so callers must pick
            // how null is treated.
            get
            {
                return this._Enabled;
            }
            set
            {
                // Lifted != on Nullable<bool> treats null against null as equal and skips the
                // store. Null against false counts as different, so false is stored.
                if ((this._Enabled != value))
                {
                    this._Enabled = value;
                }
            }
        }
    }

    /// <summary>
    /// Row whose three strings are all required by their column mapping. In the DbType text, Name
    /// and AssemblyName allow 100 characters and TypeName allows 200.
    /// </summary>
    public class ID_ServicesSpecReadResult
    {
        private int _ServicesSpec_ID;

        private string _Name;

        private string _TypeName;

        private string _AssemblyName;

        public ID_ServicesSpecReadResult()
        {
        }

        /// <summary>
        /// Int NOT NULL key, so a value read from a row is never null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesSpec_ID", DbType="Int NOT NULL")]
        public int ServicesSpec_ID
        {
            get
            {
                return this._ServicesSpec_ID;
            }
            set
            {
                if ((this._ServicesSpec_ID != value))
                {
                    this._ServicesSpec_ID = value;
                }
            }
        }

        /// <summary>
        /// NOT NULL with CanBeNull=false marks Name as required to the mapping, yet the setter
        /// still stores null if given it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(100) NOT NULL", CanBeNull=false)]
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
        /// The NVarChar(200) limit is twice that of the sibling columns. The property is plain
        /// string, so no limit applies when code assigns it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeName", DbType="NVarChar(200) NOT NULL", CanBeNull=false)]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssemblyName", DbType="NVarChar(100) NOT NULL", CanBeNull=false)]
        public string AssemblyName
        {
            get
            {
                return this._AssemblyName;
            }
            set
            {
                if ((this._AssemblyName != value))
                {
                    this._AssemblyName = value;
                }
            }
        }
    }

    /// <summary>
    /// Widest row in the file, with three required smallint IDs, two required flags and twelve
    /// nullable smallint values. Every numeric column is SmallInt, so each value lies in -32768 to
    /// 32767.
    /// </summary>
    public class ID_SIOReadResult
    {
        /// <summary>
        /// short matches SQL SmallInt exactly. In C#, arithmetic on two shorts yields int, so
        /// storing a sum back needs an explicit cast such as (short)(a + b), which wraps around
        /// silently above 32767 in an unchecked context.
        /// </summary>
        private short _SIO_ID;

        private short _SCP_ID;

        private short _Mercury_SIO_Index;

        /// <summary>
        /// SIOType_ID is nullable here but required in ID_SIOTypeReadResult, so a row may name no
        /// type. Matching the two needs a HasValue check first.
        /// </summary>
        private System.Nullable<short> _SIOType_ID;

        /// <summary>
        /// Nullable counts keep null apart from zero. Null means the column held no value, and 0
        /// means a stored count of zero.
        /// </summary>
        private System.Nullable<short> _InputCnt;

        private System.Nullable<short> _OutputCnt;

        private System.Nullable<short> _ReaderCnt;

        /// <summary>
        /// Bit NOT NULL maps to plain bool, so unlike the nullable fields around it this flag is
        /// never null and is false in a fresh instance.
        /// </summary>
        private bool _Enable;

        private System.Nullable<short> _Port;

        private System.Nullable<short> _Channel_Out;

        private System.Nullable<short> _Channel_In;

        private System.Nullable<short> _PhysicalAddress;

        private System.Nullable<short> _MaxSIORetryCount;

        private System.Nullable<short> _NumOfSioNextIn;

        private System.Nullable<short> _NumOfSioNextOut;

        private System.Nullable<short> _NumOfSioNextRdr;

        private bool _Reverse;

        public ID_SIOReadResult()
        {
        }

        /// <summary>
        /// The three required IDs open the row. Being non-nullable, each reads 0 in an instance
        /// that no read has filled.
        /// </summary>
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIOType_ID", DbType="SmallInt")]
        public System.Nullable<short> SIOType_ID
        {
            get
            {
                return this._SIOType_ID;
            }
            set
            {
                // Lifted comparison on Nullable<short>: if both sides are null the store is
                // skipped, and if one side is null and the other is 5 they differ, so the new
                // value is stored.
                if ((this._SIOType_ID != value))
                {
                    this._SIOType_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InputCnt", DbType="SmallInt")]
        public System.Nullable<short> InputCnt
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OutputCnt", DbType="SmallInt")]
        public System.Nullable<short> OutputCnt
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReaderCnt", DbType="SmallInt")]
        public System.Nullable<short> ReaderCnt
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enable", DbType="Bit NOT NULL")]
        public bool Enable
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Port", DbType="SmallInt")]
        public System.Nullable<short> Port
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

        /// <summary>
        /// Channel_Out and Channel_In are separate nullable columns, so one may hold a value while
        /// the other is null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_Out", DbType="SmallInt")]
        public System.Nullable<short> Channel_Out
        {
            get
            {
                return this._Channel_Out;
            }
            set
            {
                if ((this._Channel_Out != value))
                {
                    this._Channel_Out = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_In", DbType="SmallInt")]
        public System.Nullable<short> Channel_In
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PhysicalAddress", DbType="SmallInt")]
        public System.Nullable<short> PhysicalAddress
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
        /// Nullable like the other settings in this row. A caller that needs a number must supply
        /// its own fallback when HasValue is false, since GetValueOrDefault would give 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxSIORetryCount", DbType="SmallInt")]
        public System.Nullable<short> MaxSIORetryCount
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

        /// <summary>
        /// The three NumOfSioNext columns are independent nullable shorts, and nothing here ties
        /// them to InputCnt, OutputCnt or ReaderCnt.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextIn", DbType="SmallInt")]
        public System.Nullable<short> NumOfSioNextIn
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextOut", DbType="SmallInt")]
        public System.Nullable<short> NumOfSioNextOut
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextRdr", DbType="SmallInt")]
        public System.Nullable<short> NumOfSioNextRdr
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

        /// <summary>
        /// Second required Bit column of the row, which keeps the default false until a read sets
        /// it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reverse", DbType="Bit NOT NULL")]
        public bool Reverse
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
    }

    /// <summary>
    /// Lookup row with a required smallint key and optional name, description and three optional
    /// counts. Its ReaderCnt, InputCnt and OutputCnt share names and types with those in
    /// ID_SIOReadResult, but each class holds its own copies and nothing here keeps them in step.
    /// </summary>
    public class ID_SIOTypeReadResult
    {
        private short _SIOType_ID;

        private string _Name;

        private string _Description;

        private System.Nullable<short> _ReaderCnt;

        private System.Nullable<short> _InputCnt;

        private System.Nullable<short> _OutputCnt;

        public ID_SIOTypeReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIOType_ID", DbType="SmallInt NOT NULL")]
        public short SIOType_ID
        {
            get
            {
                return this._SIOType_ID;
            }
            set
            {
                if ((this._SIOType_ID != value))
                {
                    this._SIOType_ID = value;
                }
            }
        }

        /// <summary>
        /// NVarChar(50) without NOT NULL, so Name may be null even in a filled row.
        /// </summary>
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50)")]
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
        /// Null here means the column was empty, which is distinct from a stored count of 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReaderCnt", DbType="SmallInt")]
        public System.Nullable<short> ReaderCnt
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InputCnt", DbType="SmallInt")]
        public System.Nullable<short> InputCnt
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OutputCnt", DbType="SmallInt")]
        public System.Nullable<short> OutputCnt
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
    }

    /// <summary>
    /// Row with a required smallint key and an optional name and description, each limited to 255
    /// characters in the column mapping.
    /// </summary>
    public class ID_SiteLookupResult
    {
        private short _Site_ID;

        private string _Name;

        private string _Description;

        public ID_SiteLookupResult()
        {
        }

        /// <summary>
        /// Spelled Site_ID here but SITE_ID in the ID_Status classes. Both are SmallInt NOT NULL
        /// mapped to short.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Site_ID", DbType="SmallInt NOT NULL")]
        public short Site_ID
        {
            get
            {
                return this._Site_ID;
            }
            set
            {
                if ((this._Site_ID != value))
                {
                    this._Site_ID = value;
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
    /// Four optional strings mapped as VarChar rather than NVarChar. None is marked NOT NULL, so
    /// any of them may be null.
    /// </summary>
    public class ID_SQLVersionResult
    {
        private string _SQL_Version;

        private string _Product_Level;

        private string _SQL_Edition;

        private string _SQL_Version_Name;

        public ID_SQLVersionResult()
        {
        }

        /// <summary>
        /// No setter in this class trims or parses, so the text arrives exactly as the column holds
        /// it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL_Version", DbType="VarChar(255)")]
        public string SQL_Version
        {
            get
            {
                return this._SQL_Version;
            }
            set
            {
                if ((this._SQL_Version != value))
                {
                    this._SQL_Version = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Product_Level", DbType="VarChar(255)")]
        public string Product_Level
        {
            get
            {
                return this._Product_Level;
            }
            set
            {
                if ((this._Product_Level != value))
                {
                    this._Product_Level = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL_Edition", DbType="VarChar(255)")]
        public string SQL_Edition
        {
            get
            {
                return this._SQL_Edition;
            }
            set
            {
                if ((this._SQL_Edition != value))
                {
                    this._SQL_Edition = value;
                }
            }
        }

        /// <summary>
        /// VarChar(10) is the shortest column limit in the file, though the string property itself
        /// accepts any length.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL_Version_Name", DbType="VarChar(10)")]
        public string SQL_Version_Name
        {
            get
            {
                return this._SQL_Version_Name;
            }
            set
            {
                if ((this._SQL_Version_Name != value))
                {
                    this._SQL_Version_Name = value;
                }
            }
        }
    }

    /// <summary>
    /// Row of five required smallint columns plus an optional name. ID_Status_402Result and
    /// ID_Status_403Result declare exactly the same columns and mappings but are separate classes
    /// with no shared base, so a method typed for one will not accept the others.
    /// </summary>
    public class ID_Status_401Result
    {
        private short _SITE_ID;

        private short _Channel_ID;

        private short _SCP_ID;

        private short _Mercury_Index;

        /// <summary>
        /// SmallInt NOT NULL like the other IDs, so in a filled instance 0 means the column held 0.
        /// In a fresh instance, 0 is just the default.
        /// </summary>
        private short _SourceDatabaseId;

        private string _Name;

        public ID_Status_401Result()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
        public short SourceDatabaseId
        {
            get
            {
                return this._SourceDatabaseId;
            }
            set
            {
                if ((this._SourceDatabaseId != value))
                {
                    this._SourceDatabaseId = value;
                }
            }
        }

        /// <summary>
        /// Name is the only nullable column of the row, NVarChar(255) without NOT NULL.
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
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }
    }

    /// <summary>
    /// Same layout as ID_Status_401Result. A change to the columns of one class does not carry over
    /// to this one.
    /// </summary>
    public class ID_Status_402Result
    {
        private short _SITE_ID;

        private short _Channel_ID;

        private short _SCP_ID;

        private short _Mercury_Index;

        private short _SourceDatabaseId;

        private string _Name;

        public ID_Status_402Result()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
        public short SourceDatabaseId
        {
            get
            {
                return this._SourceDatabaseId;
            }
            set
            {
                if ((this._SourceDatabaseId != value))
                {
                    this._SourceDatabaseId = value;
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
    }

    /// <summary>
    /// Third class with the same layout. The classes are not partial and declare no conversion
    /// operators, so copying one status row into another type means assigning each of the six
    /// properties by hand.
    /// </summary>
    public class ID_Status_403Result
    {
        private short _SITE_ID;

        private short _Channel_ID;

        private short _SCP_ID;

        private short _Mercury_Index;

        private short _SourceDatabaseId;

        private string _Name;

        public ID_Status_403Result()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
        public short SourceDatabaseId
        {
            get
            {
                return this._SourceDatabaseId;
            }
            set
            {
                if ((this._SourceDatabaseId != value))
                {
                    this._SourceDatabaseId = value;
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
                // Uses the same guard as every setter here: the value is stored only when it
                // differs, and nothing else happens either way.
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }
    }
}
