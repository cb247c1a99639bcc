/*
 * Card access is kept as fixed-size parallel arrays. There are gmsHARDWARE_GLOBAL_AREA_MAX
 * permanent GAG/FAG slots, plus gmsTEMPORARY_ACCESS_PASSPORT_COUNT temporary slots that carry
 * start and end dates at the same index. Construction fills every slot with a blank Passport and
 * day-0 dates. Callers then read and write slots by index. The count methods skip empty pairs
 * wherever they sit, and DefragPassports packs the used pairs to the front. Clone and == work slot
 * by slot. CardUserFlags wraps two flag words and names ten bits of the first.
 */
using System;

namespace Solrovia.GMS_API.AccessControl.AccessCard
{
	/// <summary>
	/// The access a card holds: GmsDefine.gmsHARDWARE_GLOBAL_AREA_MAX permanent GAG/FAG pairs and
	/// GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT temporary pairs with start and end dates.
	/// A pair whose GAG and FAG ids are both 0 is empty.
	/// </summary>
	[Serializable]
	public class ReadersAndFloorsAccess : ICloneable
	{
		/// <summary>
		/// Index i of m_gag pairs with index i of m_fag; the pair is what gets counted, moved and
		/// compared.
		/// </summary>
		private Passport[] m_gag = NewPassports(GmsDefine.gmsHARDWARE_GLOBAL_AREA_MAX);
		private Passport[] m_fag = NewPassports(GmsDefine.gmsHARDWARE_GLOBAL_AREA_MAX);
		/// <summary>
		/// Each temporary pair goes with m_startTemp and m_endTemp at the same index.
		/// </summary>
		private Passport[] m_tempGag = NewPassports(GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT);
		private Passport[] m_tempFag = NewPassports(GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT);
		/// <summary>
		/// A new array of a class type holds nulls; the constructor replaces them with day-0 dates.
		/// </summary>
		private GmsDateTime[] m_startTemp = new GmsDateTime[GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT];
		private GmsDateTime[] m_endTemp = new GmsDateTime[GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT];

		public ReadersAndFloorsAccess()
		{
			// One loop serves both date arrays because both have the temporary count as length.
			for (int i = 0; i < m_startTemp.Length; i++)
			{
				m_startTemp[i] = new GmsDateTime(0);
				m_endTemp[i] = new GmsDateTime(0);
			}
		}

		/// <summary>
		/// A blank Passport has ID 0, so every pair starts out empty.
		/// </summary>
		private static Passport[] NewPassports(int count)
		{
			Passport[] passports = new Passport[count];
			for (int i = 0; i < count; i++) passports[i] = new Passport();
			return passports;
		}

		/// <summary>
		/// Getters index directly: i outside 0 to 7 for permanent slots, or 0 to 3 for temporary
		/// slots, throws IndexOutOfRangeException.
		/// </summary>
		public Passport GetGagPassport(int i) { return m_gag[i]; }
		public Passport GetFagPassport(int i) { return m_fag[i]; }
		public Passport GetTempGagPassport(int i) { return m_tempGag[i]; }
		public Passport GetTempFagPassport(int i) { return m_tempFag[i]; }
		public GmsDateTime GetStartTempDate(int i) { return m_startTemp[i]; }
		public GmsDateTime GetEndTempDate(int i) { return m_endTemp[i]; }

		/// <summary>
		/// Setters store the given reference without copying, so later changes to that Passport
		/// show up here.
		/// </summary>
		public void SetGagPassport(int i, Passport p) { m_gag[i] = p; }
		public void SetFagPassport(int i, Passport p) { m_fag[i] = p; }
		public void SetTempGagPassport(int i, Passport p) { m_tempGag[i] = p; }
		public void SetTempFagPassport(int i, Passport p) { m_tempFag[i] = p; }
		public void SetStartTempDate(int i, GmsDateTime d) { m_startTemp[i] = d; }
		public void SetEndTempDate(int i, GmsDateTime d) { m_endTemp[i] = d; }
		/// <summary>
		/// Changes the flag on the date object now in slot i; after Clone that object is also in
		/// the copy.
		/// </summary>
		public void SetEndTempDateAllowZero(int i, bool allowZero) { m_endTemp[i].AllowZero = allowZero; }

		/// <summary>Number of permanent pairs in use (after DefragPassports: the leading ones).</summary>
		public int GetPermCount() { return CountUsed(m_gag, m_fag); }
		/// <summary>
		/// Counts used temporary pairs; their dates play no part.
		/// </summary>
		public int GetTempCount() { return CountUsed(m_tempGag, m_tempFag); }

		/// <summary>
		/// Counts non-empty pairs in any position. For example, ID pairs (0,0), (5,0), (0,0), (0,3)
		/// give 2.
		/// </summary>
		private static int CountUsed(Passport[] gags, Passport[] fags)
		{
			int count = 0;
			for (int i = 0; i < gags.Length; i++)
				if (!IsEmpty(gags[i], fags[i])) count++;
			return count;
		}

		/// <summary>
		/// A pair is empty only when both sides are null or have ID 0, so a GAG without a FAG still
		/// counts as used.
		/// </summary>
		private static bool IsEmpty(Passport gag, Passport fag)
		{
			return (gag == null || gag.ID == 0) && (fag == null || fag.ID == 0);
		}

		/// <summary>Moves the pairs in use to the front, keeping their order.</summary>
		public void DefragPassports()
		{
			// to is the next free slot and never runs ahead of i.
			int to = 0;
			for (int i = 0; i < m_gag.Length; i++)
			{
				if (IsEmpty(m_gag[i], m_fag[i])) continue;
				Passport g = m_gag[i], f = m_fag[i];
				// The source is blanked before the target is written, so when to equals i the pair
				// lands back over the blank. Used pairs in slots 1 and 3 end up in slots 0 and 1,
				// in the same order.
				m_gag[i] = new Passport(); m_fag[i] = new Passport();
				m_gag[to] = g; m_fag[to] = f; to++;
			}
			to = 0;
			for (int i = 0; i < m_tempGag.Length; i++)
			{
				if (IsEmpty(m_tempGag[i], m_tempFag[i])) continue;
				Passport g = m_tempGag[i], f = m_tempFag[i];
				GmsDateTime s = m_startTemp[i], e = m_endTemp[i];
				m_tempGag[i] = new Passport(); m_tempFag[i] = new Passport();
				// Dates travel with their pair, and vacated slots get day-0 dates.
				m_startTemp[i] = new GmsDateTime(0); m_endTemp[i] = new GmsDateTime(0);
				m_tempGag[to] = g; m_tempFag[to] = f; m_startTemp[to] = s; m_endTemp[to] = e; to++;
			}
		}

		/// <summary>
		/// Starts from a blank instance, then overwrites each slot with a new Passport built from
		/// the original's ID, Name and AccessColor.
		/// </summary>
		public object Clone()
		{
			ReadersAndFloorsAccess copy = new ReadersAndFloorsAccess();
			for (int i = 0; i < m_gag.Length; i++)
			{
				copy.m_gag[i] = new Passport(m_gag[i]);
				copy.m_fag[i] = new Passport(m_fag[i]);
			}
			for (int i = 0; i < m_tempGag.Length; i++)
			{
				copy.m_tempGag[i] = new Passport(m_tempGag[i]);
				copy.m_tempFag[i] = new Passport(m_tempFag[i]);
				// Dates are copied by reference, so the copy and the original share each
				// GmsDateTime object.
				copy.m_startTemp[i] = m_startTemp[i];
				copy.m_endTemp[i] = m_endTemp[i];
			}
			return copy;
		}

		/// <summary>
		/// Routes to the == operator below.
		/// </summary>
		public override bool Equals(object obj) { return obj is ReadersAndFloorsAccess && this == (ReadersAndFloorsAccess)obj; }
		/// <summary>
		/// Uses only the pair counts, which equal objects always share because their IDs match slot
		/// by slot.
		/// </summary>
		public override int GetHashCode() { return GetPermCount() ^ (GetTempCount() << 8); }

		/// <summary>Equal when every pair holds the same GAG and FAG ids and the same temporary dates.</summary>
		public static bool operator ==(ReadersAndFloorsAccess x, ReadersAndFloorsAccess y)
		{
			// Two nulls are equal and one null is not; the casts to object stop this operator from
			// calling itself.
			if ((object)x == null || (object)y == null) return (object)x == (object)y;
			// Names and colours are ignored, and position matters: the same pairs in different
			// slots compare unequal unless both sides are defragmented.
			for (int i = 0; i < x.m_gag.Length; i++)
				if (x.m_gag[i].ID != y.m_gag[i].ID || x.m_fag[i].ID != y.m_fag[i].ID) return false;
			for (int i = 0; i < x.m_tempGag.Length; i++)
				if (x.m_tempGag[i].ID != y.m_tempGag[i].ID || x.m_tempFag[i].ID != y.m_tempFag[i].ID
					|| x.m_startTemp[i] != y.m_startTemp[i] || x.m_endTemp[i] != y.m_endTemp[i]) return false;
			return true;
		}

		public static bool operator !=(ReadersAndFloorsAccess x, ReadersAndFloorsAccess y) { return !(x == y); }
	}

	/// <summary>The card's option bits, as the two flag words of CARDINFO.</summary>
	[Serializable]
	public class CardUserFlags
	{
		/// <summary>
		/// Both words are stored exactly as given.
		/// </summary>
		public CardUserFlags(int flags1, int flags2)
		{
			Flags1 = flags1;
			Flags2 = flags2;
		}

		public int Flags1 { get; private set; }
		public int Flags2 { get; private set; }

		/// <summary>
		/// Tests bit n of Flags1. For example, Flags1 = 0x41 makes PermanentUser and
		/// UserPinToAccess true.
		/// </summary>
		private bool Get(int bit) { return (Flags1 & (1 << bit)) != 0; }
		/// <summary>
		/// Sets or clears one bit of Flags1 and leaves every other bit as it was; nothing here
		/// changes Flags2.
		/// </summary>
		private void Set(int bit, bool value) { Flags1 = value ? Flags1 | (1 << bit) : Flags1 & ~(1 << bit); }

		/// <summary>
		/// These properties use bits 0 to 9 of Flags1; higher bits keep whatever the constructor
		/// was given.
		/// </summary>
		public bool PermanentUser { get { return Get(0); } set { Set(0, value); } }
		public bool SupervisorOperation { get { return Get(1); } set { Set(1, value); } }
		public bool ExecutiveOperation { get { return Get(2); } set { Set(2, value); } }
		public bool EscortRequired { get { return Get(3); } set { Set(3, value); } }
		public bool EscortCapable { get { return Get(4); } set { Set(4, value); } }
		public bool DualUserControl { get { return Get(5); } set { Set(5, value); } }
		public bool UserPinToAccess { get { return Get(6); } set { Set(6, value); } }
		public bool ExtendedTime { get { return Get(7); } set { Set(7, value); } }
		public bool StoreCodeForDegradedMode { get { return Get(8); } set { Set(8, value); } }
		public bool AddLastCodeByteToPin { get { return Get(9); } set { Set(9, value); } }

		public override bool Equals(object obj) { return obj is CardUserFlags && this == (CardUserFlags)obj; }
		public override int GetHashCode() { return Flags1 ^ (Flags2 << 16); }

		/// <summary>
		/// Compares both whole words, so bits without a named property also count.
		/// </summary>
		public static bool operator ==(CardUserFlags x, CardUserFlags y)
		{
			if ((object)x == null || (object)y == null) return (object)x == (object)y;
			return x.Flags1 == y.Flags1 && x.Flags2 == y.Flags2;
		}

		public static bool operator !=(CardUserFlags x, CardUserFlags y) { return !(x == y); }
	}
}
