/*
 * Holds one row of a LINQ to SQL lookup result: a required 16-bit identifier, an optional name of
 * up to 50 characters, an optional description of up to 150 characters and a required flag. LINQ
 * to SQL fills the private fields named in each Column attribute's Storage, and the properties
 * simply expose them.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq.Mapping;

    public class ID_TransSourceTypeLookupResult
    {
        private short _SourceType_ID;

        private string _Name;

        private string _Description;

        private bool _MonitorDefault;

        public ID_TransSourceTypeLookupResult()
        {
        }

        [Column(Storage = "_SourceType_ID", DbType = "SmallInt NOT NULL")]
        public short SourceType_ID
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

        /// <summary>
        /// Because string is a reference type, a NULL column gives a null Name; the 50-character
        /// limit belongs to the column and is not checked here.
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

        /// <summary>
        /// Bit NOT NULL maps to a plain bool, unlike the nullable MonitorDefault in
        /// ID_TransTypeLookupResult.
        /// </summary>
        [Column(Storage = "_MonitorDefault", DbType = "Bit NOT NULL")]
        public bool MonitorDefault
        {
            get
            {
                return this._MonitorDefault;
            }
            set
            {
                if ((this._MonitorDefault != value))
                {
                    this._MonitorDefault = value;
                }
            }
        }
    }
}
