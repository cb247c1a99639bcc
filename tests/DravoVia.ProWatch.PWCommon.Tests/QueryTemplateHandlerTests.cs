/*
 * Checks that QueryTemplateHandler turns a template ID and its positional values into SQL filter
 * text, a shorter filter for counting, and a validity check; an unknown template gives an empty
 * filter and is invalid.
 */
using System.Text.RegularExpressions;
using DravoVia.ProWatch.PWCommon;
using Xunit;

public class QueryTemplateHandlerTests
{
    private const string ExtendedSearch = "368440E8-D714-4017-8ACE-B650F29185D8";
    private const string BadgeReports = "597CAF8B-469E-4DB1-92E3-E85C4C58E6FB";

    [Fact]
    public void BadgeSearchFilterIsBuiltFromTheTemplate()
    {
        // Whitespace runs are collapsed to one space so the asserts do not depend on the
        // template's line breaks, and the single quote in the free-form text must come out
        // doubled.
        string filter = Regex.Replace(QueryTemplateHandler.FormSqlFilter(ExtendedSearch,
            new[] { "O'Neil", "", "", "", "Visitor", "Active", "30" }), @"\s+", " ");

        Assert.StartsWith("(BADGE_TYP.DESCRP LIKE 'Visitor%') AND (BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C", filter);
        Assert.Contains("INNER JOIN CARDSTATUS ON BADGE_C.STAT_COD = CARDSTATUS.STATUS", filter);
        Assert.Contains("WHERE CARDSTATUS.DESCRP LIKE 'Active' AND DATEDIFF(dd,ISSUE_DATE,GETDATE()) <= 30", filter);
        Assert.Contains("BADGE.LNAME LIKE '%O''Neil%'", filter);
        Assert.Equal(string.Empty, QueryTemplateHandler.FormSqlFilter("unknown", new[] { "x" }));

        // An empty part of the free-form text adds no condition that matches every badge.
        Assert.DoesNotContain("'%%'", QueryTemplateHandler.FormSqlFilter(ExtendedSearch, new[] { "Smith;", "", "", "", "", "", "" }));
    }

    [Fact]
    public void CountFilterLeavesOutFreeFormAndBadgeType()
    {
        string filter = QueryTemplateHandler.FormSqlFilterForCount(ExtendedSearch,
            new[] { "Smith", "", "", "", "Visitor", "Active", "" });

        // Only the card-status join and condition are kept: the free-form text and badge type add
        // nothing, and an empty day value adds no DATEDIFF.
        Assert.Equal(" INNER JOIN CARDSTATUS ON BADGE_C.STAT_COD = CARDSTATUS.STATUS  WHERE CARDSTATUS.DESCRP LIKE 'Active'", filter);
    }

    /// <summary>
    /// A non-numeric third value, or a date range whose first date is later than its second, makes
    /// the values invalid.
    /// </summary>
    [Theory]
    [InlineData(BadgeReports, new[] { "", "", "7", "2024-01-01;2024-02-01", "90" }, true)]
    [InlineData(BadgeReports, new[] { "", "", "seven" }, false)]
    [InlineData(BadgeReports, new[] { "", "", "", "2024-02-01;2024-01-01" }, false)]
    [InlineData("unknown", new[] { "x" }, false)]
    public void SearchValuesAreChecked(string templateId, string[] values, bool valid)
    {
        Assert.Equal(valid, QueryTemplateHandler.IsParamsValid(templateId, values));
    }
}
