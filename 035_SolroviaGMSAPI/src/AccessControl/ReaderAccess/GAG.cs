using System.Collections;

namespace Solrovia.GMS_API.AccessControl.ReaderAccess
{
	/// <summary>
	/// Summary description for GAG.
	/// </summary>
	[System.Serializable]
	public class GAG : Passport, System.ICloneable
	{
		private ArrayList m_Grgs  = new System.Collections.ArrayList();

		public GAG() { }
		public GAG( int id, string name ) : base( id, name ) { }

		/// <summary>
		/// Copy constructor used by Clone. The list is copied shallowly, so both GAGs share the
		/// same Passport objects.
		/// </summary>
		protected GAG( GAG other )
		{
			Name			= other.Name;
			ID				= other.ID;
			AccessColor		= other.AccessColor;

			if(other.GrgPassports.Count != 0)
				m_Grgs		= (ArrayList)other.m_Grgs.Clone();
			else
				m_Grgs      = new System.Collections.ArrayList();
		}

		public ArrayList GrgPassports
		{
			get
			{
				if(m_Grgs == null)
					m_Grgs = new System.Collections.ArrayList();

				return m_Grgs;
			}
			set { m_Grgs = value; }
		}

		/// <summary>
		/// Contains depends on Passport's Equals; without an override only the same instance
		/// matches.
		/// </summary>
		public bool ContainsGrg( Passport grgPsprt )
		{
			return m_Grgs.Contains( grgPsprt );
		}

		/// <summary>
		/// Adds a new Grg into this GAG.
		/// </summary>
		/// <param name="grgPsprt">Grg to include in this GAG</param>
		public void AddGrg( Passport grgPsprt )
		{
			// The stored item is a new Passport copy, so a later RemoveGrg with the caller's
			// object only matches if Passport compares by value.
			if(!m_Grgs.Contains(grgPsprt))
			{
				m_Grgs.Add(new Passport(grgPsprt));
			}
		}

		/// <summary>
		/// Removes a Grg from this GAG.
		/// </summary>
		/// <param name="grgPsprt">Grg to remove from this GAG</param>
		public void RemoveGrg( Passport grgPsprt )
		{

			m_Grgs.Remove(grgPsprt);
		}
	


		public override string ToString()
		{
			return "Gag-"+ID.ToString()+": "+Name;
		}
		public object Clone()
		{
			return new GAG( this ); 
		}
	}
}
