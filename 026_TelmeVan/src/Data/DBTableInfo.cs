using System;

namespace TelmeVan.Data
{
    //Just in-case we need to store our designer properties to a File
    [Serializable()]
    public class DBTableInfo
    {
        private string m_sTablename;

        public string TableName
        {
            get { return m_sTablename; }
            set { m_sTablename = value; }
        }

        //Declare type of data source
        public enum DataSourceType { Odbc, MSSql };

        //Default Constructor
        public DBTableInfo()
        {
            m_sTablename = string.Empty;
        }

        /// <summary>
        /// Stores the name as given, null included; the parameterless constructor uses an empty
        /// name instead.
        /// </summary>
        public DBTableInfo(string TableName)
        {
            m_sTablename = TableName;
        }
    }
}
