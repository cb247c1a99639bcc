/*
 * Pairs a server name with a database name; hashcode hashes the two joined with no separator, so
 * it changes whenever either public field does.
 */
using System;

namespace Solrovia.GMS_API.Data
{
	/// <summary>
	/// Summary description for GMS_DB_ServerAndDatabaseNames.
	/// </summary>
	[System.Serializable]
    public class GMS_DB_ServerAndDatabaseNames
	{
		public	string	serverName;
		public	string	dbName;

        public GMS_DB_ServerAndDatabaseNames(string server,string db)
		{
			serverName = server;
			dbName     = db;
		}
		public int hashcode
		{
			get { return (serverName+dbName).GetHashCode(); }
		}
	}

}
