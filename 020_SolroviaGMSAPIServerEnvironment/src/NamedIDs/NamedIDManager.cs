using System;
using System.Collections;

using Solrovia.GMS_API.Database;

namespace Solrovia.GMS_API.ServerEnvironment.NamedIDs
{
	public class NamedIDManager
	{
		public NamedIDManager()
		{
		}

		public string[] GetListOfNames( NamedIDType type )
		{
			ArrayList names = null;
			
			names = Solrovia.GMS_API.Database.NamedIDs.GetListOfNamesByType( type );
			
			// Converts the untyped list into a string array for callers.
			return ((string[] )names.ToArray(typeof(string)));
		}

		public string GetNameByID( NamedIDType type, int id )
		{
			return Solrovia.GMS_API.Database.NamedIDs.GetNameById( id, type );
		}

		public int GetIDByName( NamedIDType type, string name )
		{
			return Solrovia.GMS_API.Database.NamedIDs.GetIdByName( name, type );
		}

		/// <summary>
		/// if the object has an ID specified, get the Name
		/// if the object has a Name specified, get the ID
		/// </summary>
		/// <param name="namedID">a NamedID object</param>
		/// <returns>true if item is found</returns>
		public bool Resolve( ref NamedID namedID )
		{
			bool found = false;
			string name;
			int id;

			// An ID of -1 means no ID is set, so a set ID takes precedence over any Name and the
			// Name is overwritten with the looked-up value.
			if( namedID.ID != NamedID.UNDEFINED_ID )
			{
				name = this.GetNameByID( namedID.Type, namedID.ID );
				namedID.SetIDName( namedID.ID, name );
				// Reported as found whatever the lookup returned; the ID itself is not checked
				// here.
				found = true;
			}
			else
			{
				// With neither an ID nor a Name set, the object is left unchanged and false is
				// returned.
				if( namedID.Name != null )
				{
					id = this.GetIDByName( namedID.Type, namedID.Name );
					namedID.SetIDName( id, namedID.Name );
					found = true;
				}
			}

			return found;
		}
	}
}
