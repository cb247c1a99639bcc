/*
 * Holds the fixed strings for reading and writing the advanced-search column XML and for building
 * SQL over the Cardholders tables. The Xml group names the XML declaration, elements, attributes
 * and default values. The Strings group holds SQL fragments that each carry their own surrounding
 * spaces, so they can be joined end to end without adding separators.
 */
namespace TelmeVan.Common.AdvanceSearch
{
    /// <summary>
    /// The words of the advanced-search XML (element, attribute and value names) and the pieces of
    /// the SQL that Database puts together over the CardHolders tables.
    /// </summary>
    internal static class Constants
    {
        internal static class Xml
        {
            /// <summary>
            /// Values for the XML declaration; a standalone value of "yes" means the document needs
            /// no external markup declarations.
            /// </summary>
            internal static class Declaration
            {
                public const string Version = "1.0";
                public const string Encoding = "utf-8";
                public const string Standalone = "yes";
            }

            internal static class Elements
            {
                /// <summary>
                /// XML names are case-sensitive, so these lowercase element names must match the
                /// document exactly, unlike the PascalCase attribute names below.
                /// </summary>
                public const string root = "root";
                public const string columns = "columns";
                public const string column = "column";
            }

            internal static class Attributes
            {
                public const string Name = "Name";
                public const string DisplayName = "DisplayName";
                public const string ColumnType = "ColumnType";
                public const string DatabaseName = "DatabaseName";
                public const string Owner = "Owner";
                public const string TableName = "TableName";
                public const string NullableColumnName = "NullableColumnName";
                public const string OptionList = "OptionList";
                public const string Show = "Show";
                public const string MustShow = "MustShow";
                public const string MustHide = "MustHide";
                public const string Width = "Width";
                public const string TextAlignment = "TextAlignment";
                public const string Editing = "Editing";
                public const string Sorting = "Sorting";
                public const string Resizing = "Resizing";
                public const string Merging = "Merging";
                public const string Format = "Format";
                public const string ForSearch = "ForSearch";
                public const string ForGrid = "ForGrid";
            }

            internal static class Values
            {
                /// <summary>
                /// Flag attributes such as Show or MustHide hold these words as text rather than
                /// XML booleans.
                /// </summary>
                public const string Yes = "Yes";
                public const string No = "No";
                /// <summary>
                /// Width and alignment defaults are strings because they are written as attribute
                /// text.
                /// </summary>
                public const string DefaultWidth = "100";
                public const string DefaultAlign = "Left";
            }
        }

        internal static class Strings
        {
            /// <summary>
            /// Select has only a trailing space because it opens a statement, while From, As,
            /// LeftJoin, On and Equal are padded on both sides.
            /// </summary>
            public const string Select = "SELECT ";
            public const string From = " FROM ";
            public const string As = " AS ";
            public const string Comma = ",";
            public const string Period = ".";
            public const string Space = " ";
            public const string Underscore = "_";
            /// <summary>
            /// Square brackets quote SQL Server identifiers.
            /// </summary>
            public const string BracketLeft = "[";
            public const string BracketRight = "]";
            public const string LeftJoin = " LEFT JOIN ";
            public const string On = " ON ";
            public const string Equal = " = ";
            public const string Dbo = "dbo";
            public const string CardholderExtJoin = " LEFT JOIN [Cardholders].[dbo].[CardholderExt] ON [Cardholders].[dbo].[Cardholders].[CardHolder_ID] = [Cardholders].[dbo].[CardholderExt].[CardHolder_ID]";
            public const string CardholderKeysJoin = " LEFT JOIN [Cardholders].[dbo].[CardholderKeys] ON [Cardholders].[dbo].[Cardholders].[CardHolder_ID] = [Cardholders].[dbo].[CardholderKeys].[Cardholder_ID]";
            /// <summary>
            /// This join and the next one refer to Cardholder_Card, which none of these fragments
            /// joins, so that table must already be in the query before either is appended.
            /// </summary>
            public const string BadgeTypeJoin = " LEFT JOIN [Cardholders].[dbo].[BadgeType] ON [Cardholders].[dbo].[Cardholder_Card].[BadgeType_ID] = [Cardholders].[dbo].[BadgeType].[BadgeType_ID]";
            public const string PremiSysCardLeftJoin = " LEFT JOIN [PremiSys].[dbo].[Card] ON [Cardholders].[dbo].[Cardholder_Card].[Card_Number] = [PremiSys].[dbo].[Card].[Card_Number]";
            /// <summary>
            /// The trailing comma means this column must be followed by another select item rather
            /// than placed last before FROM.
            /// </summary>
            public const string CastReportCardNumber = "CAST([Cardholders].[dbo].[Cardholder_Card].[Card_Number] AS VARCHAR(20)) AS [ReportCardNumber],";
        }
    }
}
