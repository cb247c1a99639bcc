using System;
using System.Collections;
using System.Collections.Generic;

namespace Solrovia.GMS_API.AccessControl
{
	/// <summary>Sizes of the GMS card access tables.</summary>
	public static class GmsDefine
	{
		/// <summary>Permanent GAG/FAG pairs a card holds.</summary>
		public const int gmsHARDWARE_GLOBAL_AREA_MAX = 8;
		/// <summary>Temporary GAG/FAG pairs (with start and end dates) a card holds.</summary>
		public const int gmsTEMPORARY_ACCESS_PASSPORT_COUNT = 4;
	}

	/// <summary>A time-zone group: its three raw time-zone blocks as stored in TZONEGROUP.</summary>
	[Serializable]
	public class Timezone
	{
		public Timezone() { }
		public Timezone(byte[] timezones, byte[] timezones2, byte[] timezones3)
		{
			Timezones = timezones;
			Timezones2 = timezones2;
			Timezones3 = timezones3;
		}

		public byte[] Timezones { get; set; }
		public byte[] Timezones2 { get; set; }
		public byte[] Timezones3 { get; set; }
		public string Name { get; set; }
	}
}


namespace Solrovia.GMS_API.AccessControl.ReaderAccess
{
	/// <summary>A reader with the time zone in which it grants access.</summary>
	[Serializable]
	public class CardReaderAndTimezone
	{
		public CardReaderAndTimezone(short siteNo, byte readerNo, byte tzoneNo, string readerName, string tzoneName)
		{
			Reader = new CardReader(siteNo, readerNo, readerName);
			TZonePassport = new Passport(tzoneNo, tzoneName);
		}

		public CardReader Reader { get; }
		public Passport TZonePassport { get; }
	}
	/// <summary>Global reader group: readers with their time zones.</summary>
	[Serializable]
	public class GRG : Passport
	{
		public GRG(int id, string name) : base(id, name) { }

		public ArrayList ReaderAccess { get; set; } = new ArrayList();

		public void AddAccess(CardReaderAndTimezone access)
		{
			ReaderAccess.Add(access);
		}
	}

	/// <summary>A GAG as sent to GMS: its GRGs plus the readers it holds directly.</summary>
	[Serializable]
	public class GAG_With_StandAloneReaders : GAG
	{
		public GAG_With_StandAloneReaders(GAG gag) : base(gag) { }

		public List<CardReaderAndTimezone> StandAloneReaders { get; } = new List<CardReaderAndTimezone>();
	}
}
