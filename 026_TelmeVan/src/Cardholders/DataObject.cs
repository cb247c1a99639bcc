/*
 * Three plain row classes that LINQ to SQL fills from query results, one object per returned row,
 * by matching result columns to the ColumnAttribute on each property. None of the classes carries
 * a TableAttribute, so they only describe the shape of rows read back. Each one holds strings,
 * nullable flags or a nullable count. They share no state and have no call order, because each
 * property is just a private field with a getter and a setter.
 */
using System;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq.Expressions;

namespace TelmeVan.Cardholders
{
    /// <summary>
    /// Every column here is VarChar, and DB is the only one declared NOT NULL. The other eight
    /// strings can come back null, so readers should check them before use.
    /// </summary>
    public class ID_DBServerInfoResult
    {

        private string _DB;

        private string _Version;

        private string _Level;

        private string _Edition;

        private string _Engine;

        private string _Licnese;

        private string _Machine;

        private string _Instance;

        private string _Server;

        /// <summary>
        /// LINQ to SQL creates each row through this parameterless constructor and then fills in
        /// the columns, so the constructor must stay public and take no arguments.
        /// </summary>
        public ID_DBServerInfoResult()
        {
        }

        /// <summary>
        /// Storage names the private field, so LINQ to SQL writes _DB directly when it loads a row
        /// and does not go through the setter below. CanBeNull = false matches the NOT NULL in
        /// DbType.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DB", DbType = "VarChar(10) NOT NULL", CanBeNull = false)]
        public string DB
        {
            get
            {
                return this._DB;
            }
            set
            {
                // The string != operator compares by value, so assigning an equal string changes
                // nothing. No change notification is raised either way, so the guard only skips a
                // redundant store.
                if ((this._DB != value))
                {
                    this._DB = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Version", DbType = "VarChar(30)")]
        public string Version
        {
            get
            {
                return this._Version;
            }
            set
            {
                if ((this._Version != value))
                {
                    this._Version = value;
                }
            }
        }

        /// <summary>
        /// The brackets make the name a delimited SQL identifier, so it matches a result column
        /// called Level exactly.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Name = "[Level]", Storage = "_Level", DbType = "VarChar(30)")]
        public string Level
        {
            get
            {
                return this._Level;
            }
            set
            {
                if ((this._Level != value))
                {
                    this._Level = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Edition", DbType = "VarChar(30)")]
        public string Edition
        {
            get
            {
                return this._Edition;
            }
            set
            {
                if ((this._Edition != value))
                {
                    this._Edition = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Engine", DbType = "VarChar(30)")]
        public string Engine
        {
            get
            {
                return this._Engine;
            }
            set
            {
                if ((this._Engine != value))
                {
                    this._Engine = value;
                }
            }
        }

        /// <summary>
        /// The property and field keep the spelling Licnese, and Storage must name the field
        /// exactly or the mapping fails.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Licnese", DbType = "VarChar(30)")]
        public string Licnese
        {
            get
            {
                return this._Licnese;
            }
            set
            {
                if ((this._Licnese != value))
                {
                    this._Licnese = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Machine", DbType = "VarChar(30)")]
        public string Machine
        {
            get
            {
                return this._Machine;
            }
            set
            {
                if ((this._Machine != value))
                {
                    this._Machine = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Instance", DbType = "VarChar(30)")]
        public string Instance
        {
            get
            {
                return this._Instance;
            }
            set
            {
                if ((this._Instance != value))
                {
                    this._Instance = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Server", DbType = "VarChar(30)")]
        public string Server
        {
            get
            {
                return this._Server;
            }
            set
            {
                if ((this._Server != value))
                {
                    this._Server = value;
                }
            }
        }
    }


    /// <summary>
    /// Type is a required NVarChar(25). The three permission flags map to nullable Bit columns, so
    /// each can be true, false or null, and null is not the same as false.
    /// </summary>
    public class ID_GetUserTablePropertiesResult
    {

        private string _Type;

        private System.Nullable<bool> _Viewable;

        private System.Nullable<bool> _Deletable;

        private System.Nullable<bool> _Editable;

        public ID_GetUserTablePropertiesResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Type", DbType = "NVarChar(25) NOT NULL", CanBeNull = false)]
        public string Type
        {
            get
            {
                return this._Type;
            }
            set
            {
                if ((this._Type != value))
                {
                    this._Type = value;
                }
            }
        }

        /// <summary>
        /// A NULL Bit arrives as null here, so callers must choose how to treat a missing flag, for
        /// example by testing Viewable == true.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Viewable", DbType = "Bit")]
        public System.Nullable<bool> Viewable
        {
            get
            {
                return this._Viewable;
            }
            set
            {
                // The lifted != also compares nulls: null != null is false, so nothing is stored,
                // while null != true is true, so true is stored.
                if ((this._Viewable != value))
                {
                    this._Viewable = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Deletable", DbType = "Bit")]
        public System.Nullable<bool> Deletable
        {
            get
            {
                return this._Deletable;
            }
            set
            {
                if ((this._Deletable != value))
                {
                    this._Deletable = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Editable", DbType = "Bit")]
        public System.Nullable<bool> Editable
        {
            get
            {
                return this._Editable;
            }
            set
            {
                if ((this._Editable != value))
                {
                    this._Editable = value;
                }
            }
        }
    }


    /// <summary>
    /// Each row pairs a required name of at most 128 characters with a nullable BigInt byte count.
    /// </summary>
    public class ID_DBFileInfoResult
    {

        private string _name;

        private System.Nullable<long> _Bytes;

        public ID_DBFileInfoResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_name", DbType = "NVarChar(128) NOT NULL", CanBeNull = false)]
        public string name
        {
            get
            {
                return this._name;
            }
            set
            {
                if ((this._name != value))
                {
                    this._name = value;
                }
            }
        }

        /// <summary>
        /// BigInt maps to long, so counts past the Int32 range, such as 5,000,000,000 bytes, still
        /// fit. A NULL BigInt leaves Bytes without a value.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Bytes", DbType = "BigInt")]
        public System.Nullable<long> Bytes
        {
            get
            {
                return this._Bytes;
            }
            set
            {
                if ((this._Bytes != value))
                {
                    this._Bytes = value;
                }
            }
        }
    }
}
