/*
 * Represents one of a fixed set of two supported cultures, each with a numeric id taken from
 * CultureSpec, a two-letter code and a localized display name. Lookups build fresh instances on
 * every call and fall back to English for null or unknown input, so instances are compared by
 * CultureId rather than by reference.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace TelmeVan
{
	/// <summary>
	/// Encapsulates data about an approved culture (language) for the application
	/// </summary>
	public class AppCulture
	{
		public int CultureId { get; private set; }
		public string CultureCode { get; private set; }
		public string CultureName { get; private set; }
		/// <summary>
		/// Any CultureSpec value without a case here throws, so a new culture needs a case here and
		/// an entry in EnumerateAvailableCultures.
		/// </summary>
		private AppCulture(CultureSpec c)
		{
			switch (c)
			{
				case CultureSpec.English:
					CultureId = (int)c;
					CultureCode = "en";
					CultureName = Properties.Resources.CultureEnglish;
					break;
				case CultureSpec.Spanish:
					CultureId = (int)c;
					CultureCode = "es";
					CultureName = Properties.Resources.CultureSpanish;
					break;
				default:
					throw new NotImplementedException("A culture was specified which has not yet been defined in the application code");
			}
		}

		public static AppCulture Find(string cultureCode)
		{
			if (cultureCode == null)
			{
				return Default();
			}
			// The match is exact and case-sensitive: "es" finds Spanish, but "ES" or "es-MX" finds
			// nothing and returns English.
			AppCulture culture = EnumerateAvailableCultures().FirstOrDefault(c => c.CultureCode == cultureCode);
			return culture ?? Default();
		}

		public static AppCulture Find(int cultureId)
		{
			AppCulture culture = EnumerateAvailableCultures().FirstOrDefault(c => c.CultureId == cultureId);
			return culture ?? Default();
		}

		public CultureInfo GetCultureInfo()
		{
			// The numeric id is passed as a culture identifier (LCID), so every CultureSpec value
			// must be a valid one or this constructor throws.
			return new CultureInfo(CultureId);
		}

		public override string ToString()
		{
			return CultureName;
		}
		/// <summary>
		/// Equality uses only CultureId, matching GetHashCode, because Find returns a new instance
		/// on each call.
		/// </summary>
		public override bool Equals(object obj)
		{
			var that = obj as AppCulture;
			if (that == null) { return false; }
			return that.CultureId == this.CultureId;
		}
		public override int GetHashCode()
		{
			return CultureId.GetHashCode();
		}

		public static List<AppCulture> EnumerateAvailableCultures()
		{
			var results = new List<AppCulture> {
				new AppCulture(CultureSpec.English),
				new AppCulture(CultureSpec.Spanish)
			};

			return results;
		}

		public static AppCulture Default()
		{
			return new AppCulture(CultureSpec.English);
		}
	}
}
