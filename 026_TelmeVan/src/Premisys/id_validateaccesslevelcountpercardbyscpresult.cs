/*
 * Holds one row of a LINQ to SQL query result that pairs an SCP_ID, a name and a card database
 * with two access-level counts: AccessLevelsPerCard and AccessLevelsRequired. There is no
 * TableAttribute. LINQ to SQL builds each row with the parameterless constructor and writes the
 * private fields named in Storage directly. The class performs no comparison of the counts itself.
 */
using System;
using System.Data;
using System.Linq.Expressions;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_ValidateAccessLevelCountPerCardByScpResult
    {
        private System.Nullable<short> _SCP_ID;

        /// <summary>
        /// Both string columns are NVarChar(50), but that limit is only declared in the mapping.
        /// The field accepts any length.
        /// </summary>
        private string _Name;

        private string _CardDatabase;

        /// <summary>
        /// Both counts are int?, so comparisons on them are lifted. With Required 12 and PerCard 8,
        /// Required &gt; PerCard is true. If either is null, the result is false.
        /// </summary>
        private System.Nullable<int> _AccessLevelsPerCard;

        private System.Nullable<int> _AccessLevelsRequired;

        public ID_ValidateAccessLevelCountPerCardByScpResult()
        {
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

        /// <summary>
        /// A NULL column leaves Name null. Calling a string method on it throws, so test for null
        /// first.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Name", DbType = "NVarChar(50)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                // String != compares text. Setting "A" over "A" skips the assignment, and setting
                // "B" replaces it.
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CardDatabase", DbType = "NVarChar(50)")]
        public string CardDatabase
        {
            get
            {
                return this._CardDatabase;
            }
            set
            {
                if ((this._CardDatabase != value))
                {
                    this._CardDatabase = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AccessLevelsPerCard", DbType = "Int")]
        public System.Nullable<int> AccessLevelsPerCard
        {
            get
            {
                return this._AccessLevelsPerCard;
            }
            set
            {
                if ((this._AccessLevelsPerCard != value))
                {
                    this._AccessLevelsPerCard = value;
                }
            }
        }

        /// <summary>
        /// The name is taken from the result column. Nothing in this class relates it to
        /// AccessLevelsPerCard.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AccessLevelsRequired", DbType = "Int")]
        public System.Nullable<int> AccessLevelsRequired
        {
            get
            {
                return this._AccessLevelsRequired;
            }
            set
            {
                if ((this._AccessLevelsRequired != value))
                {
                    this._AccessLevelsRequired = value;
                }
            }
        }
    }
}
