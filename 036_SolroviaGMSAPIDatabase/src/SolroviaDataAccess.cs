/*
 * Builds a SQL Server connection string from the server, database, user and password, then passes
 * it to Connection.SetConnection.
 */
using System.Text;

namespace Solrovia.GMS_API.Database
{	
	/// <summary>
	/// Summary description for SolroviaDataAccess.
	/// </summary>
	public sealed class SolroviaDataAccess
	{
		public SolroviaDataAccess()
		{
		}

		//Public function that Setting GMS database connection
		public static void InitDataAccessConnection(string servername, string databasename, string userid, string password)
		{
			// An empty server name becomes localHost and an empty user id becomes sa; the password
			// and database name are inserted as given. The string always asks for SQL Server login
			// rather than Windows login and sets a 60 second connect timeout.
			StringBuilder sqlConnectionStr= new StringBuilder();

			sqlConnectionStr.Append("data source=");
			if (servername != string.Empty)
				sqlConnectionStr.AppendFormat("{0};", servername);
			else
				sqlConnectionStr.Append("localHost;");
			sqlConnectionStr.Append("user id=");
			if (userid != string.Empty)
				sqlConnectionStr.AppendFormat("{0};", userid);
			else
				sqlConnectionStr.Append("sa;");
			sqlConnectionStr.AppendFormat("password={0};", password);
			sqlConnectionStr.AppendFormat("Initial Catalog={0};", databasename);
			sqlConnectionStr.Append("Trusted_Connection=no;");
			sqlConnectionStr.Append("Connect Timeout=60;");

			Connection.SetConnection(sqlConnectionStr.ToString());
		}
	}
}
