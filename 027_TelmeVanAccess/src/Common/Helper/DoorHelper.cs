namespace TelmeVan.Access.Common.Helper;

using System.Collections.Generic;
using System.Linq;
using API.Data.LinqToSql;
using API.Objects;

public static class DoorHelper
{
    public static CardFormat GetAccessCardFormat(dsLinqToSqlDataContext dc, short CardFormatID)
    {
        var formats = GetAccessCardFormats(dc);
        // Returns null when no enabled format has this ID, because List.Find gives the default for
        // a reference type.
        return formats.Find(card => card.CardFormatId == CardFormatID);
    }

    public static List<CardFormat> GetAccessCardFormats(dsLinqToSqlDataContext dc)
    {
        // The bit test runs in memory after AsEnumerable, so every format row is fetched and then
        // filtered here.
        var list = dc.ACRfmts
            .Select(f => new { f.Name, f.Node_ID, f.CDFormatFlag, f.Mercury_CardFormat_Index })
            .AsEnumerable()
            .Where(f => (f.CDFormatFlag & (1 << f.Mercury_CardFormat_Index)) == (1 << f.Mercury_CardFormat_Index))
            .Select(f => new CardFormat
            {
                CardFormatId = f.Node_ID,
                Name = f.Name
            }).ToList();
        // Firmware does not accept prox cards unless they are first; they should be sorted by the card format type identifier
        return list.OrderBy(x => x.CardFormatId).ToList();
    }
}
