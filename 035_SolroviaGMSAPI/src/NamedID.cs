using System;

namespace Solrovia.GMS_API
{
	/// <summary>
	/// Class to represent objects in access control system that are identified by their name and or id.
	/// For example CardType.
	/// </summary>
	[Serializable]
	public class NamedID : ICloneable
	{
		public NamedID(NamedIDType type)
		{
			m_type = type;
		}
		public NamedID(NamedIDType type, int id)
		{
			m_type = type;
			m_id = id;
		}
		public NamedID(NamedIDType type, int id, string name)
		{
			m_type = type;
			m_name = name;
			m_id = id;
		}

		public const int UNDEFINED_ID = -1;

		/// <summary>
		/// Default ID and name mean "nothing set". Equality then fails even against another default
		/// instance, because empty names never match.
		/// </summary>
		private int m_id = UNDEFINED_ID;
		private string m_name = string.Empty;
		private NamedIDType m_type = NamedIDType.eUnknownType;

		public int ID
		{
			get { return m_id; }
			set
			{
				// Setting the ID clears the name to null, so a NamedID holds either an ID or a
				// name. Use SetIDName to keep both.
				m_id = value;
				m_name = null;
			}
		}

		public string Name
		{
			get { return m_name; }
			set
			{
				m_name = value;
				// Setting the name drops the ID back to UNDEFINED_ID, which makes equality compare
				// by name.
				m_id = UNDEFINED_ID;
			}
		}
		public NamedIDType Type
		{
			get { return m_type;  }
			set { m_type = value; }

		}
		public void SetIDName(int id, string name)
		{
			m_id = id;
			m_name = name;
		}

		public override bool Equals(System.Object obj)
		{
			return  obj is NamedID && (this == (NamedID)obj);
		}

		public static bool operator==(NamedID x, NamedID y)
		{
			if((object)x == null && (object)y == null) return true;
			if((object)x == null || (object)y == null) return false;

			// Different types never match, even with the same ID.
			if(x.Type != y.Type) return false;

			if(x.ID == UNDEFINED_ID &&  y.ID == UNDEFINED_ID)
				//if name not null, then it is the case when we compare objects, where IDs are undefined yet (for example, 
				//in Card Info tab user will work with names, not IDs)
				//
				return !string.IsNullOrEmpty(x.Name) && !string.IsNullOrEmpty(y.Name) && x.Name.ToUpper() == y.Name.ToUpper(); 

			// Once either ID is defined, only IDs count and names are ignored. For example, (5,
			// "A") equals (5, "B"), but (5, "A") does not equal (-1, "A").
			return x.ID == y.ID;
		}

		public static bool operator!=(NamedID x, NamedID y)
		{
			return !(x==y);
		}

		#region ICloneable Members
		public object Clone()
		{
			// A shallow copy is enough, since every field is a value type, an enum or a string.
			return MemberwiseClone();
		}
		#endregion
	}
}
