using System;

namespace TelmeVan.Data
{
	/// <summary>
	/// This is the class that is used to determine select filtering over SQL tables.
	/// </summary>
	[Serializable]
	public class DataFilter
	{
		#region Member Variables
		private string m_sTablename;	
		private string m_sWhereClause;
		#endregion

        // String used to split up the "fully qualified" table names into the two parts - schema & table.
        private const string CHAR_DELIMITER = "·";

		#region Public Properties
		public string Table
		{
			set {m_sTablename = value;}
			get {return m_sTablename;}
		}

		public string WhereClause
		{
			set {m_sWhereClause = value;}
			get {return m_sWhereClause;}
		}

		public string DataTableName
		{
			set { 
                // Split the table name into the schema and table name.
                char[] delimiter = CHAR_DELIMITER.ToCharArray();    // delimiter between schema and table_name
                string[] split = value.Split(delimiter,2);          // only split once, for schema & table_name
                m_sTablename = split[split.Length - 1];
            }
			get {return m_sTablename;}
		}
		#endregion

		#region Constructor
		/// <summary>
		/// Default constructor.
		/// </summary>
		public DataFilter()
		{
			m_sTablename = string.Empty;
			m_sWhereClause = string.Empty;
		}

		/// <summary>
		/// Overloaded constructor to add the where clause in.
		/// </summary>
		/// <param name="Table">Table to query.</param>
		/// <param name="WhereClause">Where clause to apply.</param>
		public DataFilter(string Table, string WhereClause)
		{
			m_sTablename = Table;
			m_sWhereClause = WhereClause;
		}
		#endregion
	}
}
