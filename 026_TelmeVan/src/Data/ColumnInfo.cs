/*
 * Holds one table column's name, type name and .NET type, set once in the constructor and exposed
 * through read-only getters; DataAccess.GetSelectForTable reads Name to build its column list.
 */
using System;

namespace TelmeVan.Data
{
    /// <summary>
    /// This class stores information about a particular table column.
    /// </summary>
    public class ColumnInfo
    {
        private string _name;
        private string _dataTypeName;
        private Type _dataType;

        /// <summary>
        /// No argument is checked, so null values are stored and returned as given.
        /// </summary>
        public ColumnInfo(string name, string dataTypeName, Type dataType)
        {
            _name = name;
            _dataTypeName = dataTypeName;
            _dataType = dataType;
        }

        public string Name
        {
            get { return _name; }
        }

        public string DataTypeName
        {
            get { return _dataTypeName; }
        }

        public Type DataType
        {
            get { return _dataType; }
        }
    }
}
//End Namespace TelmeVan.Data
