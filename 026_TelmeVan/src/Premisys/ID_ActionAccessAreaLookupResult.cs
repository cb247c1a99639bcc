/*
 * Holds one row of a LINQ to SQL result set with four nullable columns. Each Column attribute's
 * Storage names the private field that LINQ to SQL fills directly when it builds a row. The public
 * setters assign only when the new value differs and raise no change notification.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;

    public partial class ID_ActionAccessAreaLookupResult
    {
        /// <summary>
        /// This Int column allows NULL, so a row without a value leaves this null rather than 0.
        /// </summary>
        private int? _AccessArea_ID;

        private int? _Mercury_AccessArea_Index;

        private string _Name;

        private string _Description;

        public ID_ActionAccessAreaLookupResult()
        {
        }

        [Column(Storage="_AccessArea_ID", DbType="Int")]
        public int? AccessArea_ID
        {
            get
            {
                return this._AccessArea_ID;
            }
            set
            {
                // The comparison is lifted: null against null counts as equal and skips the write,
                // while null against 5 differs and assigns.
                if ((this._AccessArea_ID != value))
                {
                    this._AccessArea_ID = value;
                }
            }
        }

        [Column(Storage="_Mercury_AccessArea_Index", DbType="Int")]
        public int? Mercury_AccessArea_Index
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

        /// <summary>
        /// NVarChar(255) describes the column only; the setter does not check length, so a longer
        /// string is kept as given.
        /// </summary>
        [Column(Storage="_Name", DbType="NVarChar(255)")]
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

        [Column(Storage="_Description", DbType="NVarChar(255)")]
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
