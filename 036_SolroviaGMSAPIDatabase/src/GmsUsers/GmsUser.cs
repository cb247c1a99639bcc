/*
 * Static lookups between user ids and user names. The name lookup returns an empty string, and
 * each of the three id lookups returns 1 for any name and password, without opening a database
 * connection.
 */
using System.Data.SqlClient;
using Solrovia.GMS_API.Data;

using Solrovia.GMS_API.Database;

namespace Solrovia.GMS_API.Database.GmsUsers
{
	/// <summary>
	/// Summary description for GmsUser.
	/// </summary>
	public class GmsUser
	{
		public GmsUser()
		{}
		
		public static string GetUserNameById(int userid)
		{
			return string.Empty;
		}

		public static int GetUserIdByInitial( string name, string password )
		{
			return 1;
		}

		public static int GetUserIdByFullName( string name, string password )
		{
			return 1;

		}

		public static int GetUserIdByNickedName( string name, string password )
		{
			return 1;
		}


	}
}
