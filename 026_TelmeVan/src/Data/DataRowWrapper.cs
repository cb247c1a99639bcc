using System.Data;

using TelmeVan.Collections.Generic;

namespace TelmeVan.Data
{
    /// <summary>
    /// A class that allows the user to treat a <see cref="System.Data.DataRow"/> as an 
    /// Indexible collection.
    /// </summary>
    public class DataRowWrapper : IIndexibleValue_get<string, object>, IIndexibleValue_get<int,object>
    {
        public System.Data.DataRow DataSource { get; set; }

        /// <summary>
        /// Constructs a new <see cref="DataRowWrapper"/> class using an empty dataRow.
        /// </summary>
        public DataRowWrapper():this(null)
        {
        }

        /// <summary>
        /// Constructs a new <see cref="DataRowWrapper"/> class.
        /// </summary>
        /// <param name="row">The <see cref="System.Data.DataRow"/> to initilize from.</param>
        public DataRowWrapper(DataRow row)
        {
            this.DataSource = row;
        }

        #region IIndexibleValue_get<string,object> Members

        object IIndexibleValue_get<string, object>.this[string index]
        {
            get
            {
                // Return the item at the given index or null if DataSource is set to null.
                return (this.DataSource == null) ? null : this.DataSource[index];
            }
        }

        #endregion

        #region IIndexibleValue_get<int,object> Members
        object IIndexibleValue_get<int, object>.this[int index]
        {
            get
            {
                // Return the item at the given index or null if DataSource is set to null.
                return (this.DataSource == null) ? null : this.DataSource[index];
            }
        }
        #endregion
    }
}
