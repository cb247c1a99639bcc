using Solrovia.GMS_API.ServerEnvironment.NamedIDs;

namespace Solrovia.GMS_API.APIClient
{
	/// <summary>
	/// Thin wrapper that gives API clients access to one NamedIDManager owned by this instance.
	/// </summary>
	public class NamedIDs
	{
		private NamedIDManager m_NamedIDsManager = new NamedIDManager();

		//return array of the names by the name type
		public string[] GetListOfNames(NamedIDType type)
		{
			return m_NamedIDsManager.GetListOfNames(type);
		}

		//returns name string by the type and id
		public string GetNameByID(NamedIDType type, int id)
		{
			return m_NamedIDsManager.GetNameByID(type,id);
		}

		//returns id by the type and name
		public int GetIDByName(NamedIDType type, string name)
		{
			return m_NamedIDsManager.GetIDByName(type,name);
		}

		/// <summary>
		/// Fills namedID in place through ref; the bool reports whether resolution succeeded.
		/// </summary>
		public bool Resolve(ref NamedID namedID)
		{
			return m_NamedIDsManager.Resolve(ref namedID);
		}
	}
}
