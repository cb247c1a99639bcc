using System;
using Solrovia.GMS_API.Partitioning;

namespace Solrovia.GMS_API
{
	/// <summary>
	/// Id and name of a configured item (access group, reader group, time zone, floor ...) with the
	/// colour the operator's partitioning gives it.
	/// </summary>
	[Serializable]
	public class Passport
	{
		public Passport() { }
		public Passport(int id) { ID = id; }
		public Passport(int id, string name) { ID = id; Name = name; }
		public Passport(Passport other)
		{
			ID = other.ID;
			Name = other.Name;
			AccessColor = other.AccessColor;
		}

		public int ID { get; set; }
		public string Name { get; set; } = "";
		public ItemColorType AccessColor { get; set; } = ItemColorType.eUndefined;

		public static explicit operator Passport(int id) { return new Passport(id); }
	}
}
