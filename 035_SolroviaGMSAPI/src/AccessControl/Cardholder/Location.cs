/*
 * Holds a city, state and ZIP code as strings, each read and written directly through its property
 * with no checks.
 */
namespace Solrovia.GMS_API.AccessControl.Cardholder
{
	/// <summary>
	/// Summary description for Location.
	/// </summary>
	[System.Serializable]
	public sealed class Location
	{
        private string m_City;
        private string m_State;
        private string m_Zip;

        public string City
        {
            get { return m_City; }
            set { m_City = value; }
        }

        public string State
        {
            get { return m_State; }
            set { m_State = value; }
        }

        public string ZIP
        {
            get { return m_Zip; }
            set { m_Zip = value; }
        }

        /// <summary>
        /// True only when all three fields are non-null and non-empty; a value made only of spaces
        /// still counts as filled.
        /// </summary>
        public bool IsComplete() { return !string.IsNullOrEmpty(m_City) && !string.IsNullOrEmpty(m_State) && !string.IsNullOrEmpty(m_Zip); }
	}
}
