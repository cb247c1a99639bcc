#region Using


#endregion

namespace TelmeVan.Common.AdvanceSearch
{
	/// <summary>
	/// These represent the primary datatypes that we can seek/search and be concerned about
	/// </summary>
	public enum SupportedSqlDbType
	{
		/// <summary>
		/// The order of members sets their numeric values, so new members should go at the end if
		/// those values are ever stored.
		/// </summary>
		BigInt,
		Binary,
		Bit,
		Char,
		DateTime,
		Decimal,
		Float,
		Image,
		Int,
		Money,
		NChar,
		NText,
		NVarChar,
		Real,
		SmallInt,
		Text,
		TinyInt,
		UniqueIdentifier,
		VarBinary,
		VarChar
	}
}
