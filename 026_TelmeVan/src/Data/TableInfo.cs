/*
 * Pairs a DataTable schema with a list of ColumnInfo entries that callers add one by one. Both are
 * set in the constructor and can't be replaced from outside. The list starts empty and only grows.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace TelmeVan.Data
{
    public class TableInfo
    {

        #region Constructors
        public TableInfo(DataTable tableSchema)
        {
            this.Schema = tableSchema;
            this.ColumnInfoList = new List<ColumnInfo>();
        }
        #endregion Constructors


        #region Properties
        public DataTable Schema { get; private set; }
        public List<ColumnInfo> ColumnInfoList { get; private set; }

        #endregion Properties


        #region Methods

        public void AddColumnInfo(string name, string dataTypeName, Type dataType)
        {
            // Convenience overload that builds the ColumnInfo from its three parts.
            this.AddColumnInfo(new Data.ColumnInfo(name, dataTypeName, dataType));
        }

        /// <summary>
        /// Null entries are ignored silently, so the list never holds null.
        /// </summary>
        public void AddColumnInfo(ColumnInfo info)
        {
            if (info != null)
            {
                this.ColumnInfoList.Add(info);
            }
        }

        #endregion Methods

    }
}
