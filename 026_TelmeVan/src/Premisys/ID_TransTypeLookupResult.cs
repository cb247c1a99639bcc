/*
 * Holds one row of a LINQ to SQL lookup result: a required 16-bit type identifier, an optional
 * name of up to 75 characters, an optional description of up to 150 characters and an optional
 * flag. Its layout matches ID_TransSourceTypeLookupResult except for the 75-character name and the
 * nullable flag.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq.Mapping;

    public class ID_TransTypeLookupResult
    {
        private short _TransactionType_ID;

        private string _Name;

        private string _Description;

        private bool? _MonitorDefault;

        public ID_TransTypeLookupResult()
        {
        }

        /// <summary>
        /// SmallInt NOT NULL gives a plain short, so an identifier never reads as null.
        /// </summary>
        [Column(Storage = "_TransactionType_ID", DbType = "SmallInt NOT NULL")]
        public short TransactionType_ID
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

        [Column(Storage = "_Name", DbType = "NVarChar(75)")]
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
        /// Bit without NOT NULL maps to bool?, so callers must handle three states: true, false and
        /// null; because null != false is true, the setter writes null over false.
        /// </summary>
        [Column(Storage = "_MonitorDefault", DbType = "Bit")]
        public bool? MonitorDefault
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
