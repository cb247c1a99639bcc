/*
 * Maps between numeric ids and display names for several lookup tables, chosen by NamedIDType.
 * Each ListOfTables member carries an attribute naming its table and its key and value columns.
 * GetTableNameByNamedType finds the right attribute by reflection, and the three public methods
 * build their queries from it. StaffPosition is handled differently: its names sit in ACTIONS
 * after a prefix and a dot, and its ids are offset by the key of a reserved bracketed row. Its
 * paths therefore strip prefixes and add or subtract that base.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using System.Reflection;
using System.Collections;

namespace Solrovia.GMS_API.Database
{
	public sealed class NamedIDs
	{
		class TableAndColumns
		{
			public TableAndColumns( string tableName, string keyColName, string valueColName)
			{
				m_tableName = tableName;
				m_keyColumnName = keyColName;
				m_valueColumnName = valueColName;
			}
			private string m_tableName;
			private string m_keyColumnName;
			private string m_valueColumnName;
			public string TableName {get{return m_tableName;}}
			public string KeyColumnName {get{return m_keyColumnName;}}
			public string ValueColumnName {get{return m_valueColumnName;}}
		}

		/// <summary>
		/// Ties one NamedIDType to a table and to its key and value column names.
		/// </summary>
		[AttributeUsage( AttributeTargets.All, Inherited=true, AllowMultiple = false )]
		class NamedIdTableInfoAttribute : Attribute
		{
		    private NamedIDType m_namedIdType;
			private TableAndColumns m_tableAndCols = null;
			
			public NamedIdTableInfoAttribute( NamedIDType namedIdType, string tableName, string keyColName, string valueColName)
			{
			   m_namedIdType = namedIdType;
			   m_tableAndCols = new TableAndColumns( tableName, keyColName, valueColName );
			}
			public NamedIDType NamedIdType {get{return m_namedIdType;}}
			public TableAndColumns TableAndColumns {get{return m_tableAndCols;}}
		}

		/// <summary>
		/// Preset for tables keyed by MsgNo with their text in MsgText.
		/// </summary>
		[AttributeUsage( AttributeTargets.All, Inherited=true, AllowMultiple = false )]
		class MsgNoAndTextTableInfoAttribute : NamedIdTableInfoAttribute
		{
			public MsgNoAndTextTableInfoAttribute( NamedIDType namedIdType, string tableName)
				:base ( namedIdType, tableName, "MsgNo", "MsgText" )
			{}
		}
		/// <summary>
		/// Preset for tables keyed by Id with their text in Name.
		/// </summary>
		[AttributeUsage( AttributeTargets.All, Inherited=true, AllowMultiple = false )]
		class IdAndNameTableInfoAttribute : NamedIdTableInfoAttribute
		{
			public IdAndNameTableInfoAttribute( NamedIDType namedIdType, string tableName)
				:base ( namedIdType, tableName, "Id", "Name" )
			{}
		}

		/// <summary>
		/// Only the attributes on these members are read; their numeric values play no part in this
		/// class.
		/// </summary>
		enum ListOfTables
		{
		   [IdAndNameTableInfoAttribute(NamedIDType.CardStatus,   "CARDSTATUSTYPES" )]      CARDSTATUSTYPES = 0,
		   [IdAndNameTableInfoAttribute(NamedIDType.CardType,	  "CARDTYPES" )]            CARDTYPES,
           [IdAndNameTableInfoAttribute(NamedIDType.Department,   "DEPARTMENT" )]           DEPARTMENT,
		   [IdAndNameTableInfoAttribute(NamedIDType.Title,        "TITLES" )]               TITLES,
		   [IdAndNameTableInfoAttribute(NamedIDType.CardUserType, "CARDUSERTYPES" )]        CARDUSERTYPES,
		   [MsgNoAndTextTableInfoAttribute(NamedIDType.CastType,   "CASTS" )]      CARDTRANSTYPES,
			// ACTIONS.MsgText is really Location#.Reasonname .  So when displaying
			// STAFFPOSITION we need to read the value and strip off the ".reasonname"
		   [MsgNoAndTextTableInfoAttribute(NamedIDType.StaffPosition,   "ACTIONS" )]      STAFFPOSITION,
	    };

		private static TableAndColumns GetTableNameByNamedType( NamedIDType eType )
		{
			// GetFields on an enum also returns its hidden value field, which has no attributes
			// and is passed over.
			FieldInfo[] fields = typeof ( ListOfTables ).GetFields( );

			foreach ( FieldInfo fi in fields )
			{
				Attribute[] attributes = Attribute.GetCustomAttributes(fi);
                foreach ( Attribute a in attributes )
				{
					if ( a is NamedIdTableInfoAttribute )
					{
						if ( ((NamedIdTableInfoAttribute)a).NamedIdType == eType)
						{
							// The first member whose attribute has this type wins. Null means the
							// type has no table, and each public method turns that into its own
							// failure value.
							return ((NamedIdTableInfoAttribute)a).TableAndColumns;
						}
					}
				}
			}
			return null;
		}

		public static string GetNameById( int id, NamedIDType eType )
		{
			string name = string.Empty;
			TableAndColumns tableAndCol = GetTableNameByNamedType(eType);
			if (tableAndCol == null)
				return null;
			else
			{	
				// ACTIONS.MsgText is really Location#.Reasonname .  So when displaying
				// we need to read the value and strip off the ".reasonname"
				if (eType != NamedIDType.StaffPosition)
				{  // Normal case

					StringBuilder sqlstr = new StringBuilder();
					// The id is written straight into the text and only the first row's value is
					// used. A missing row leaves an empty string.
					sqlstr.AppendFormat("select {0} from {1} where {2}={3}", tableAndCol.ValueColumnName, tableAndCol.TableName, tableAndCol.KeyColumnName, id);
					SqlDataReader dr = SqlDataAccess.ExecuteReader(System.Data.CommandType.Text, sqlstr.ToString());
					if (dr != null)
					{
						if (dr.Read()) 
						{
							name = dr.GetValue(0).ToString();
						}
						dr.Close();
					}
				}
				else
				{ // Do (what was originally) the GetTransNameById processing
						StringBuilder sqlstrResid = new StringBuilder();
						// Lists the keys of ACTIONS rows whose text ends in ']'.
						sqlstrResid.AppendFormat("select {0} from {1} where {2} like '%]'", tableAndCol.KeyColumnName, tableAndCol.TableName, tableAndCol.ValueColumnName);

						SqlDataReader drResid = SqlDataAccess.ExecuteReader(System.Data.CommandType.Text, sqlstrResid.ToString() );
						
						if (drResid != null && drResid.Read())
						{
							// After the first Read, eight more land on the ninth such row, and
							// that row's key becomes the base.
							for ( int i=1; i<=8;  i++ ) 
								drResid.Read();
							name = drResid.GetValue(0).ToString();
						}
						drResid.Close();
					// The stored key is id plus base plus one, so with a base of 40, id 2 reads
					// key 43. An empty base string makes Convert.ToInt32 throw, and with no catch
					// in this method the exception reaches the caller.
					id += Convert.ToInt32(name)+1;
					name = string.Empty;

					StringBuilder sqlstr = new StringBuilder();
					sqlstr.AppendFormat("select {0} from {1} where {2}={3}", tableAndCol.ValueColumnName, tableAndCol.TableName, tableAndCol.KeyColumnName, id);
					SqlDataReader dr = SqlDataAccess.ExecuteReader(System.Data.CommandType.Text, sqlstr.ToString());
					if (dr != null && dr.Read()) 
					{
						name = dr.GetValue(0).ToString();
					}
					// Everything up to and including the first dot is removed, so "3.Late" gives
					// "Late". With no dot, IndexOf returns -1 and the whole text is kept.
					int ptrPos = name.IndexOf(".");
					name = name.Substring(ptrPos+1);
					dr.Close();
				}
			}
			return name;
		}

		public static int GetIdByName(string name, NamedIDType eType)
		{
			// -1 is returned for an unmapped type and for any exception, since the catch below
			// swallows everything.
			int id = -1;
			TableAndColumns tableAndCol = GetTableNameByNamedType(eType);
			if (tableAndCol == null)
				return -1;
			else
			{
				try
				{
					// ACTIONS.MsgText is really Location#.name .  So when
					// searching for a particular name for the STAFFPOSITION we
					// need to 	"select * from ACTIONS where MsgText LIKE '%.' + ? "
					// as opposed to doing a "SELECT * from ACTIONS where MsgText = '.' + ?"
					if (eType != NamedIDType.StaffPosition)
					{ // Normal case
						// Matches the value exactly and parses the first column of the first row
						// as the id.
						string sqlstr = string.Format( System.Globalization.CultureInfo.InvariantCulture, "select {0} from {1} where {2}=@param", tableAndCol.KeyColumnName, tableAndCol.TableName, tableAndCol.ValueColumnName );
						SqlParameter param = new SqlParameter( "@param", name ); 
						object obj = SqlDataAccess.ExecuteScalar( CommandType.Text, sqlstr, param );
						if ( obj != null )
						{
							id = int.Parse( obj.ToString() );
						}
					}
					else // need to do the old 'GetTransIdByName()' processing
					{
						string residstr = String.Empty;
						string sqlstr = string.Format( "select {0} from {1} where {2} like '%]'", tableAndCol.KeyColumnName, tableAndCol.TableName, tableAndCol.ValueColumnName );
						SqlDataReader dr = SqlDataAccess.ExecuteReader(System.Data.CommandType.Text, sqlstr);
						if (dr != null && dr.Read()) 
						{
						// Retrieve the resident number of reader from reader - For Trans reason, we do not care!
							for ( int i=1; i<=8;  i++ )
								dr.Read();
							residstr = dr.GetValue(0).ToString();
						}
						dr.Close();
						// id starts at -1, so after this step it is -1 minus the base, e.g. -41
						// for a base of 40.
						id -= Convert.ToInt32(residstr);

						// The threshold ((-1)*id-1) works back to the base, so only keys above it
						// are searched, and the text must end with the name.
						sqlstr = "select " + tableAndCol.KeyColumnName + " from " + tableAndCol.TableName + " where " + tableAndCol.ValueColumnName + " LIKE '%' + @param and " + tableAndCol.KeyColumnName + " > " + ((-1)*id-1);

						SqlParameter param = new SqlParameter( "@param", (object)name ?? string.Empty ); 
						object obj = SqlDataAccess.ExecuteScalar( CommandType.Text, sqlstr, param );

						if ( obj != null )
						{
							// Adding the found key undoes the offset: key 43 with base 40 gives 43
							// - 41 = 2, the same id that GetNameById maps to key 43.
							id += Int32.Parse( obj.ToString() );
						}
					}
				}
				catch { }
			}
			return id;
		}

		public static ArrayList GetListOfNamesByType( NamedIDType eType )
		{
			TableAndColumns tableAndCol = GetTableNameByNamedType(eType);
			if (tableAndCol == null)
				return null;

			ArrayList list = new ArrayList();
			using (SqlConnection conn = Connection.GetConnection())
			{
				try
				{
					// Now, retrieve the actual trans/parking code from database.
					StringBuilder sqlstr = new StringBuilder();
					// Values come back in key order, are trimmed, and blank ones are dropped.
					sqlstr.AppendFormat("select {0} from {1} order by {2}", tableAndCol.ValueColumnName, tableAndCol.TableName, tableAndCol.KeyColumnName );
					SqlDataReader dr = SqlDataAccess.ExecuteReader(conn, System.Data.CommandType.Text, sqlstr.ToString());
					while (dr.Read()) 
					{
						string s = dr.GetValue(0).ToString().Trim();
						if ( s.Length > 0)
							// ALL list contents are Trimmed
							list.Add( s ) ;
					}
					dr.Close();
					// Execute only for StaffPosition to strip the location prefix
					if (eType == NamedIDType.StaffPosition)
					{
						// Find out how many reserved entries are in the DB.
						// traceback, equipment, GMT and trans
						// Store the pos so that later on we can discriminate
						// reserved from other ones
						int nReserved = 0;
						int n;
						// Each entry starting with '[' is counted and removed. Other entries are
						// kept only when exactly nine bracketed entries have come before them, and
						// they are cut after their first dot. Stepping n back after RemoveAt keeps
						// the loop on the entry that moved into that place.
						for ( n=0; n<list.Count; n++ )
						{
							string s = (string)list[n] ;
							if ( s[0] == '[' )
							{
								nReserved++;
								list.RemoveAt(n);
								n--;
							}
							else
							{
								if ( nReserved != 9 )
								{
									list.RemoveAt(n);
									n--;
								}
								else
								{
									int ptrPos = s.IndexOf(".");
									s = s.Substring(ptrPos+1);
									list[n] = s;
								}
							}
						}
					}
				}
				catch
				{
				}
				finally
				{
					// Disposing closes the connection, and the list returned holds whatever was
					// read before any exception.
					if (conn != null)
						conn.Dispose();
				}
			}
			return list ;
		}
	}
}
