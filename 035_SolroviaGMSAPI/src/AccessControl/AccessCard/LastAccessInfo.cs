namespace Solrovia.GMS_API.AccessControl.AccessCard
{
	/// <summary>
	/// Summary description for LastAccessInfo.
	/// </summary>
	[System.Serializable]
	public sealed class LastAccessInfo
	{
		private CardReader m_Reader = null;	// last access reader
		private GmsDateTime m_AccessTime = null; // last access time

		/// <summary>
		/// Either value may be null; nothing here checks them.
		/// </summary>
		public		LastAccessInfo( CardReader reader, GmsDateTime time )
		{
			m_Reader = reader;
			m_AccessTime = time;
		}
		public CardReader CardReader	{ get { return m_Reader; }	 }
		public GmsDateTime AccessTime	{ get { return m_AccessTime; } }
	}
}
