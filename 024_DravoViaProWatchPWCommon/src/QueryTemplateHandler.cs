/*
 * Builds SQL filter text for badge searches from a search template id and an array of user-entered
 * values. Each public method asks QueryTemplate.GetSearchTemplatefields for the template's field
 * list, pairs that list with the values by position, and hands each non-empty value to a per-field
 * helper. The helpers for card type, card status, issue, expiry and last access share two strings
 * passed by ref: a growing format template, started from QueryTemplate.BADGECTEMPLATE or
 * COUNTBADGECTEMPLATE, and the SQL rendered from it, so each call adds one join and one AND
 * condition. Free-form and badge-type values are built separately and ANDed onto the result at the
 * end. IsParamsValid applies numeric and date checks to the same template-and-values layout.
 */
using System;
using System.Linq;
using System.Collections.Generic;

namespace DravoVia.ProWatch.PWCommon
{
    /// <summary>
    /// Holds only static methods and no fields; the only shared state it touches is QueryTemplate's
    /// static template map, which it reads through GetSearchTemplatefields.
    /// </summary>
    public class QueryTemplateHandler
    {
        #region common method

        /// <summary>
        /// The form comma seperated data.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <param name="seperator">
        ///     The seperator.
        /// </param>
        /// <returns>
        /// The form comma seperated data.
        /// </returns>
        private static string FormCommaSeperatedData(string value, char seperator)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value))
            {
                string[] array = value.Split(seperator);
                for (int i = 0; i < array.Count(); i++)
                {
                    bool firstFlag = true;
                    if (!string.IsNullOrEmpty(value))
                    {
                        if (firstFlag)
                        {
                            firstFlag = false;
                            f = value;
                        }
                        else
                        {
                            f = f + "," + f;
                        }
                    }
                }
            }

            return f;
        }

        /// <summary>
        /// The get data count.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <param name="seperator">
        ///     The seperator.
        /// </param>
        /// <returns>
        /// The get data count.
        /// </returns>
        private static int GetDataCount(string value, char seperator)
        {
            // Counts the non-empty parts after splitting on the separator, so "a;;b" splits into
            // "a", "" and "b" and gives 2, while ";" or an empty or null value gives 0.
            int f = 0;
            if (!string.IsNullOrEmpty(value))
            {
                string[] array = value.Split(seperator);
                for (int i = 0; i < array.Count(); i++)
                {
                    if (!string.IsNullOrEmpty(array[i]))
                    {
                        f++;
                    }
                }
            }

            return f;
        }

        /// <summary>
        /// The get data list.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <param name="seperator">
        ///     The seperator.
        /// </param>
        /// <returns>
        /// The get data list.
        /// </returns>
        private static List<String> GetDataList(string value, char seperator)
        {
            // Keeps the same non-empty parts that GetDataCount counts, in their original order, so
            // list[0] and list[1] are the first and second non-empty parts and the count always
            // agrees with GetDataCount for the same input.
            List<string> f = new List<string>();
            if (!string.IsNullOrEmpty(value))
            {
                string[] array = value.Split(seperator);
                for (int i = 0; i < array.Count(); i++)
                {
                    if (!string.IsNullOrEmpty(array[i]))
                    {
                        f.Add(array[i]);
                    }
                }
            }

            return f;
        }
        #endregion

        #region Form where sql of every field

        /// <summary>
        /// The form filter for company name.
        /// </summary>
        /// <param name="whereSql">
        ///     The where sql.
        /// </param>
        /// <returns>
        /// The form filter for company name.
        /// </returns>
        private static string FormFilterForCompanyName(string whereSql)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(whereSql))
            {
                // Wraps an already-built condition on COMPANY columns in a BADGE.ID subquery that
                // joins BADGE_C to COMPANY; an empty condition gives an empty string rather than a
                // subquery with an empty WHERE.
                f = string.Format(
                        "(BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C INNER JOIN COMPANY ON BADGE_C.COMPANY_ID = COMPANY.ID WHERE {0}))",
                        whereSql);
            }

            return f;
        }

        /// <summary>
        /// The form filter for card number.
        /// </summary>
        /// <param name="whereSql">
        ///     The where sql.
        /// </param>
        /// <returns>
        /// The form filter for card number.
        /// </returns>
        private static string FormFilterForCardNumber(string whereSql)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(whereSql))
            {
                // Card number lives on BADGE_C itself, so the subquery needs no join; as with the
                // company variant, empty input returns an empty string.
                f = string.Format(
                        "(BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C WHERE {0}))", whereSql);
            }

            return f;
        }

        /// <summary>
        /// The form filter for card type.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <returns>
        /// The form filter for card type.
        /// </returns>
        private static string FormFilterForCardType(string value)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value))
            {
                f = string.Format( 
                        "(BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C INNER JOIN BADGE_C_AUX ON BADGE_C.ID = BADGE_C_AUX.ID AND BADGE_C.CARDNO = BADGE_C_AUX.CARDNO INNER JOIN BADGE_TYP ON BADGE_TYP.ID = BADGE_C_AUX.CARD_TYPE WHERE BADGE_TYP.DESCRP LIKE '{0}%'))",
                        value);
            }

            return f;
        }

        /// <summary>
        /// The form filter for card status.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <returns>
        /// The form filter for card status.
        /// </returns>
        private static string FormFilterForCardStatus(string value)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value))
            {
                f = string.Format(
                         "(BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C INNER JOIN CARDSTATUS ON BADGE_C.STAT_COD = CARDSTATUS.STATUS WHERE CARDSTATUS.DESCRP = '{0}'))",
                         value);
            }

            return f;
        }

        /// <summary>
        /// The form filter for issue interval days.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <returns>
        /// The form filter for issue interval days.
        /// </returns>
        private static string FormFilterForIssueIntervalDays(string value)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value))
            {
                f = string.Format(
                        "(BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C WHERE DATEDIFF(dd,ISSUE_DATE,GETDATE()) <= {0} DATEDIFF(dd,ISSUE_DATE,GETDATE()) >= 0))",
                        value);
            }

            return f;
        }

        /// <summary>
        /// The form filter for expire interval days.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <returns>
        /// The form filter for expire interval days.
        /// </returns>
        private static string FormFilterForExpireIntervalDays(string value)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value))
            {
                f = string.Format(
                        "(BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C WHERE DATEDIFF(dd, GETDATE(), EXPIRE_DATE ) <= {0} AND DATEDIFF(dd, GETDATE(), EXPIRE_DATE ) >= 0))",
                        value);
            }

            return f;
        }

        /// <summary>
        /// The form filter for last access interval days.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <returns>
        /// The form filter for last access interval days.
        /// </returns>
        private static string FormFilterForLastAccessIntervalDays(string value)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value))
            {
                f = string.Format(
                       "(BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C WHERE DATEDIFF(dd, LAST_ACC, GETDATE() ) >= {0} OR ISNULL(LAST_ACC, 0) = 0 ))",
                       value);
            }

            return f;
        }

        /// <summary>
        /// The form sql filter.
        /// </summary>
        /// <param name="sqlStr">
        ///     The sql str.
        /// </param>
        /// <param name="sqlTemplate">
        ///     The sql template.
        /// </param>
        /// <param name="fromSql">
        ///     The from sql.
        /// </param>
        /// <param name="whereSql">
        ///     The where sql.
        /// </param>

        private static void FormSqlFilter(ref string sqlStr, ref string sqlTemplate, string fromSql, string whereSql)
        {
            // Renders the filter and advances the template together. With template "{0} WHERE
            // {1}", a first call with fromSql " J1 " and whereSql "C1" sets sqlStr to " J1  WHERE
            // C1" and the template to "  J1  {0} WHERE C1 {1}", keeping both placeholders just
            // after the text already inserted. A second call with " J2 " and "C2" then gives "  J1
            // J2  WHERE C1  AND C2". sqlStr is rebuilt on each call, not appended to, so only the
            // value left after the last call holds every condition.
            if (string.IsNullOrEmpty(sqlStr))
            {
                // An empty sqlStr marks the first condition, which must not be preceded by AND.
                sqlStr = string.Format(sqlTemplate, fromSql, whereSql);
                // Text placed into sqlTemplate is read again as a format string on the next call,
                // so fromSql and whereSql must not contain braces.
                sqlTemplate = string.Format(sqlTemplate, " " + fromSql + " {0}", whereSql + " {1}");
            }
            else
            {
                // Every later condition gets a leading AND, so all conditions in one subquery are
                // combined by AND.
                sqlStr = string.Format(sqlTemplate, fromSql, " AND " + whereSql);
                sqlTemplate = string.Format(sqlTemplate, " " + fromSql + " {0}", " AND " + whereSql + " {1}");
            }
        }

        /// <summary>
        /// The form filter for company name.
        /// </summary>
        /// <param name="sqlStr">
        ///     The sql str.
        /// </param>
        /// <param name="sqlTemplate">
        ///     The sql template.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        private static void FormFilterForCompanyName(ref string sqlStr, ref string sqlTemplate, string value)
        {
            // Does nothing unless the template has been set; callers set it before their field
            // loop and check that value is non-empty before calling.
            if (!string.IsNullOrEmpty(sqlTemplate))
            {
                string fromSql = string.Empty;
                string whereSql = string.Empty;

                fromSql = " INNER JOIN COMPANY ON BADGE_C.COMPANY_ID = COMPANY.ID ";
                // The trailing % makes this a prefix match: "Acme" matches any company name
                // starting with "Acme".
                whereSql = "COMPANY.NAM LIKE '" + value + "%'";

                FormSqlFilter(ref sqlStr, ref sqlTemplate, fromSql, whereSql);
            }
        }

        /// <summary>
        /// The form filter for card number.
        /// </summary>
        /// <param name="sqlStr">
        ///     The sql str.
        /// </param>
        /// <param name="sqlTemplate">
        ///     The sql template.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        private static void FormFilterForCardNumber(ref string sqlStr, ref string sqlTemplate, string value)
        {
            if (!string.IsNullOrEmpty(sqlTemplate))
            {
                string fromSql = string.Empty;
                string whereSql = string.Empty;

                // A blank join is passed because CARDNO is a BADGE_C column and needs no extra
                // table.
                fromSql = " ";
                whereSql = "BADGE_C.CARDNO LIKE '" + value + "%'";

                FormSqlFilter(ref sqlStr, ref sqlTemplate, fromSql, whereSql);
            }
        }

        /// <summary>
        /// The form filter for card type.
        /// </summary>
        /// <param name="sqlStr">
        ///     The sql str.
        /// </param>
        /// <param name="sqlTemplate">
        ///     The sql template.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        private static void FormFilterForCardType(ref string sqlStr, ref string sqlTemplate, string value)
        {
            if (!string.IsNullOrEmpty(sqlTemplate))
            {
                string fromSql = string.Empty;
                string whereSql = string.Empty;

                // BADGE_C_AUX is matched on both ID and CARDNO, then its CARD_TYPE is looked up in
                // BADGE_TYP so the description can be prefix-matched.
                fromSql = " INNER JOIN BADGE_C_AUX ON BADGE_C.ID = BADGE_C_AUX.ID AND BADGE_C.CARDNO = BADGE_C_AUX.CARDNO INNER JOIN BADGE_TYP ON BADGE_TYP.ID = BADGE_C_AUX.CARD_TYPE ";
                whereSql = "BADGE_TYP.DESCRP LIKE '" + value + "%'";

                FormSqlFilter(ref sqlStr, ref sqlTemplate, fromSql, whereSql);
            }
        }

        /// <summary>
        /// The form filter for card status.
        /// </summary>
        /// <param name="sqlStr">
        ///     The sql str.
        /// </param>
        /// <param name="sqlTemplate">
        ///     The sql template.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        private static void FormFilterForCardStatus(ref string sqlStr, ref string sqlTemplate, string value)
        {
            if (!string.IsNullOrEmpty(sqlTemplate))
            {
                string fromSql = string.Empty;
                string whereSql = string.Empty;

                fromSql = " INNER JOIN CARDSTATUS ON BADGE_C.STAT_COD = CARDSTATUS.STATUS ";
                // No % is added, so the status description must match the whole pattern, for
                // example "Active" matches only a description equal to "Active" unless the value
                // itself contains LIKE wildcards.
                whereSql = "CARDSTATUS.DESCRP LIKE '" + value + "'";

                FormSqlFilter(ref sqlStr, ref sqlTemplate, fromSql, whereSql);
            }
        }

        /// <summary>
        /// The form filter for issue interval days.
        /// </summary>
        /// <param name="sqlStr">
        ///     The sql str.
        /// </param>
        /// <param name="sqlTemplate">
        ///     The sql template.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        private static void FormFilterForIssueIntervalDays(ref string sqlStr, ref string sqlTemplate, string value)
        {
            if (!string.IsNullOrEmpty(sqlTemplate))
            {
                string fromSql = string.Empty;
                string whereSql = string.Empty;

                fromSql = " ";
                // Keeps cards whose issue date is from 0 to value days before today; with "30", a
                // card issued 12 days ago passes, one issued 40 days ago or dated in the future
                // does not.
                whereSql = "DATEDIFF(dd,ISSUE_DATE,GETDATE()) <= " + value + " AND DATEDIFF(dd,ISSUE_DATE,GETDATE()) >=0";

                FormSqlFilter(ref sqlStr, ref sqlTemplate, fromSql, whereSql);
            }
        }

        /// <summary>
        /// The form filter for expire interval days.
        /// </summary>
        /// <param name="sqlStr">
        ///     The sql str.
        /// </param>
        /// <param name="sqlTemplate">
        ///     The sql template.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        private static void FormFilterForExpireIntervalDays(ref string sqlStr, ref string sqlTemplate, string value)
        {
            if (!string.IsNullOrEmpty(sqlTemplate))
            {
                string fromSql = string.Empty;
                string whereSql = string.Empty;

                // Expiry accepts either one part (a day count) or two parts (start and end)
                // separated by ';'.
                char seperator = ';';
                if (GetDataCount(value, seperator) == 1)
                {
                    fromSql = " ";
                    // One part is a window forward from today: with "30", a card expiring in 0 to
                    // 30 days passes, while one already expired or expiring in 45 days does not.
                    whereSql = "(DATEDIFF(dd, GETDATE(), EXPIRE_DATE ) <= " + value + " AND DATEDIFF(dd, GETDATE(), EXPIRE_DATE) >= 0)";
                }
                else if (GetDataCount(value, seperator) == 2)
                {
                    // Two parts are used as a day range: EXPIRE_DATE must fall on or after the
                    // first part and on or before the second, both compared by whole days.
                    List<string> list = GetDataList(value, seperator);

                    fromSql = " ";
                    whereSql = "(DATEDIFF(dd, '" + list[0] + "', EXPIRE_DATE ) >= 0" +
                               " AND DATEDIFF(dd, '" + list[1] + "', EXPIRE_DATE) <=0)";
                }

                FormSqlFilter(ref sqlStr, ref sqlTemplate, fromSql, whereSql);

            }
        }

        /// <summary>
        /// The form filter for last access interval days.
        /// </summary>
        /// <param name="sqlStr">
        ///     The sql str.
        /// </param>
        /// <param name="sqlTemplate">
        ///     The sql template.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        private static void FormFilterForLastAccessIntervalDays(ref string sqlStr, ref string sqlTemplate, string value)
        {
            if (!string.IsNullOrEmpty(sqlTemplate))
            {
                string fromSql = string.Empty;
                string whereSql = string.Empty;

                // A LEFT OUTER JOIN keeps cards with no last-access row; their LAST_ACC is NULL,
                // which ISNULL turns into 0 so they count as never used.
                fromSql = " LEFT OUTER JOIN BADGE_C_LASTACC ON BADGE_C.ID = BADGE_C_LASTACC.ID AND BADGE_C.CARDNO = BADGE_C_LASTACC.CARDNO ";
                // A card passes if it was never used or its last access is more than value days
                // ago, and it was issued at least value days ago; with "90", a card idle for 100
                // days and issued 200 days ago passes, one issued 30 days ago does not.
                whereSql = "( (ISNULL(BADGE_C_LASTACC.LAST_ACC, 0) = 0 OR DATEDIFF(dd, BADGE_C_LASTACC.LAST_ACC, GETDATE() ) > " + value + ")\r\n                                             AND DATEDIFF(dd,ISSUE_DATE,GETDATE()) >= " + value + ")";
                
                FormSqlFilter(ref sqlStr, ref sqlTemplate, fromSql, whereSql);
            }
        }

        /// <summary>
        /// The form filter for basic search.
        /// </summary>
        /// <param name="TemplateId">
        ///     The template id.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <returns>
        /// The form basic filter.
        /// </returns>
        private static string FormBasicFilter(string TemplateId, string value)
        {
            // Returns an empty string when either argument is empty or the id is not one of the
            // two below, which QueryTemplate maps to field lists that begin with four FreeForm
            // fields.
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value) && !string.IsNullOrEmpty(TemplateId))
            {
                if (string.Equals(TemplateId, "89253773-5A92-4BF9-B6A0-97AA50914E31") ||
                    string.Equals(TemplateId, "368440E8-D714-4017-8ACE-B650F29185D8"))
                {
                    // With value "ann;lee", the first-name group becomes "( BADGE.FNAME LIKE
                    // '%ann%'  OR BADGE.FNAME LIKE '%lee%')"; the last-name group is built the
                    // same way, while the company and card-number groups are additionally wrapped
                    // in BADGE.ID subqueries.
                    string f_fistname = FormFilterString("BADGE.FNAME", value, ';');
                    string f_lastname = FormFilterString("BADGE.LNAME", value, ';');
                    string f_companyname = FormFilterForCompanyName(FormFilterString("COMPANY.NAM", value, ';'));
                    string f_CardNumber = QueryTemplateHandler.FormFilterForCardNumber(FormFilterString("BADGE_C.CARDNO", value, ';'));

                    // The four groups are ORed, so a badge matches when any term appears anywhere
                    // in its first name, last name, company name or card number.
                    f = "(" + f_fistname + " OR " + f_lastname + " OR " + f_companyname + " OR " + f_CardNumber + ")";
                }
            }

            return f;
        }

        /// <summary>
        /// The form filter string.
        /// </summary>
        /// <param name="fieldName">
        ///     The field name.
        /// </param>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <param name="seperator">
        ///     The seperator.
        /// </param>
        /// <returns>
        /// The form filter string.
        /// </returns>
        private static string FormFilterString(string fieldName, string value, char seperator)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value))
            {
                // Splits the value into terms and builds one contains-match per non-empty term,
                // all ORed; "a;;b" on BADGE.FNAME gives "( BADGE.FNAME LIKE '%a%'  OR BADGE.FNAME
                // LIKE '%b%')".
                string[] array = value.Split(seperator);
                // Declared outside the loop so only the first non-empty term is written without a
                // leading OR, even when earlier parts were empty.
                bool firstFlag = true;

                for (int i = 0; i < array.Count(); i++)
                {
                    if (!string.IsNullOrEmpty(array[i]))
                    {

                        if (firstFlag)
                        {
                            firstFlag = false;
                            f = string.Format(" {0} LIKE '%{1}%' ", fieldName, array[i]);
                        }
                        else
                        {
                            f = f + " OR " + string.Format("{0} LIKE '%{1}%'", fieldName, array[i]);
                        }
                    }
                }

                // Parentheses are added only when at least one term was found, so input such as
                // ";;" returns an empty string.
                if (!string.IsNullOrEmpty(f))
                {
                    f = "(" + f + ")";
                }
            }

            return f;
        }

        /// <summary>
        /// The form filter for badge type.
        /// </summary>
        /// <param name="value">
        ///     The value.
        /// </param>
        /// <returns>
        /// The form filter for badge type.
        /// </returns>
        private static string FormFilterForBadgeType(string value)
        {
            string f = string.Empty;
            if (!string.IsNullOrEmpty(value))
            {
                // Unlike the other field filters this is a bare prefix match on BADGE_TYP.DESCRP,
                // with no BADGE.ID subquery around it.
                f = string.Format(
                      "(BADGE_TYP.DESCRP LIKE '{0}%')",
                      value);
            }

            return f;
        }
        #endregion

        #region public method

        /// <summary>
        /// The form sql filter.
        /// </summary>
        /// <param name="TemplateId">
        ///     The template id.
        /// </param>
        /// <param name="values">
        ///     The values.
        /// </param>
        /// <returns>
        /// The form sql filter.
        /// </returns>
        public static string FormSqlFilter(string TemplateId, string[] values)
        {
            // f collects the final filter; whereSql receives the BADGE.ID subquery rendered by the
            // ref helpers, and sqlTemplate holds its growing format string.
            string f = string.Empty;
            string whereSql = string.Empty;
            string sqlTemplate = string.Empty;

            // An id missing from the map gives null and the method returns an empty string; the
            // list returned is the map's own instance, so it is only read here.
            List<QueryTemplate.FieldName> fieldNameList = QueryTemplate.GetSearchTemplatefields(TemplateId);
            if (fieldNameList != null && fieldNameList.Count() > 0)
            {
                string FreeForm = "";
                // Starting from BADGECTEMPLATE puts every card type, status, issue, expiry and
                // last-access condition into one subquery over BADGE_C, joined by AND.
                sqlTemplate = QueryTemplate.BADGECTEMPLATE;
                // Extended Search with values "ann", "", "", "", "", "Active", "30" (if
                // Util.CleanSQLData returns them unchanged) gives one subquery holding the status
                // and issue conditions, then " AND " and the free-form group for "ann".
                for (int i = 0; i < fieldNameList.Count; i++)
                {
                    QueryTemplate.FieldName fieldName = fieldNameList[i];
                    // values may be shorter than the field list; fields with no value or an empty
                    // value are skipped, and values beyond the list's length are ignored.
                    if (values.Count() > i)
                    {
                        string fieldValue = values[i];
                        if (!string.IsNullOrEmpty(fieldValue))
                        {
                            // Cleaning happens once, before the field branch, so every helper
                            // below receives the text returned by Util.CleanSQLData rather than
                            // the raw input.
                            fieldValue = Util.CleanSQLData(fieldValue);
                            if (fieldName == QueryTemplate.FieldName.FreeForm)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    if (string.IsNullOrEmpty(FreeForm))
                                    {
                                        FreeForm = fieldValue;
                                    }
                                    else
                                    {
                                        // Free-form boxes are joined with ';' so FormFilterString
                                        // can split them back into terms; "ann" and "lee" become
                                        // "ann;lee". A single box containing ';' is split into
                                        // several terms as well.
                                        FreeForm = FreeForm + ';' + fieldValue;
                                    }
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.CardType)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    // These helpers run in the order of the template's field list,
                                    // and each updates whereSql and sqlTemplate for the next one.
                                    QueryTemplateHandler.FormFilterForCardType(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.CardStatus)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForCardStatus(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.IssueIntervalDays)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForIssueIntervalDays(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.ExpireIntervalDays)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForExpireIntervalDays(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.LastAccessIntervalDays)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForLastAccessIntervalDays(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.BadgeType)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    // Badge type conditions are ANDed straight onto f, outside the
                                    // subquery, and accumulate if the list holds more than one
                                    // BadgeType field.
                                    if (string.IsNullOrEmpty(f))
                                    {
                                        f = FormFilterForBadgeType(fieldValue);
                                    }
                                    else
                                    {
                                        f = f + " AND " + FormFilterForBadgeType(fieldValue);
                                    }
                                }
                            }
                        }
                    }
                }

                // Form whereSql
                if (!string.IsNullOrEmpty(whereSql))
                {
                    // The parts are assembled in a fixed order: badge type conditions, then the
                    // subquery, then the free-form group, each joined by AND.
                    if (string.IsNullOrEmpty(f))
                    {
                        f = whereSql;
                    }
                    else if (!string.IsNullOrEmpty(f) && !string.IsNullOrEmpty(whereSql))
                    {
                        f = f + " AND " + whereSql;
                    }
                }

                // Form free form 
                if (!string.IsNullOrEmpty(FreeForm))
                {
                    if (string.IsNullOrEmpty(f))
                    {
                        // FreeForm is only non-empty when the template contains FreeForm fields;
                        // FormBasicFilter expands it into an OR over name, company and card
                        // number.
                        f = FormBasicFilter(TemplateId, FreeForm);
                    }
                    else
                    {
                        f = f + " AND " + FormBasicFilter(TemplateId, FreeForm);
                    }
                }
            }

            return f;
        }
        
        /// <summary>
        /// The form sql filter for count.
        /// </summary>
        /// <param name="TemplateId">
        ///     The template id.
        /// </param>
        /// <param name="values">
        ///     The values.
        /// </param>
        /// <returns>
        /// The form sql filter for count.
        /// </returns>
        public static string FormSqlFilterForCount(string TemplateId, string[] values)
        {
            // Runs the same positional loop as FormSqlFilter but starts from COUNTBADGECTEMPLATE,
            // so the result is join text followed by WHERE and the ANDed conditions instead of a
            // BADGE.ID subquery.
            string f = string.Empty;
            string whereSql = string.Empty;
            string sqlTemplate = string.Empty;

            List<QueryTemplate.FieldName> fieldNameList = QueryTemplate.GetSearchTemplatefields(TemplateId);
            if (fieldNameList != null && fieldNameList.Count() > 0)
            {

                // For Badge Reports with values "", "Active", the result is " INNER JOIN
                // CARDSTATUS ON BADGE_C.STAT_COD = CARDSTATUS.STATUS  WHERE CARDSTATUS.DESCRP LIKE
                // 'Active'".
                sqlTemplate = QueryTemplate.COUNTBADGECTEMPLATE;
                for (int i = 0; i < fieldNameList.Count; i++)
                {
                    QueryTemplate.FieldName fieldName = fieldNameList[i];
                    if (values.Count() > i)
                    {
                        string fieldValue = values[i];
                        if (!string.IsNullOrEmpty(fieldValue))
                        {
                            fieldValue = Util.CleanSQLData(fieldValue);
                            // FreeForm and BadgeType have no branch here, so their values add
                            // nothing; a Basic Search id, whose fields are all FreeForm, always
                            // yields an empty string.
                            if (fieldName == QueryTemplate.FieldName.CardType)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForCardType(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.CardStatus)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForCardStatus(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.IssueIntervalDays)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForIssueIntervalDays(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.ExpireIntervalDays)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForExpireIntervalDays(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                            else if (fieldName == QueryTemplate.FieldName.LastAccessIntervalDays)
                            {
                                if (!string.IsNullOrEmpty(fieldValue))
                                {
                                    QueryTemplateHandler.FormFilterForLastAccessIntervalDays(ref whereSql, ref sqlTemplate, fieldValue);
                                }
                            }
                        }
                    }
                }
                
                // Form whereSql
                if (!string.IsNullOrEmpty(whereSql))
                {
                    // f is still empty at this point, so the result is exactly the text built by
                    // the ref helpers.
                    if (string.IsNullOrEmpty(f))
                    {
                        f = whereSql;
                    }
                    else if (!string.IsNullOrEmpty(f) && !string.IsNullOrEmpty(whereSql))
                    {
                        f = f + " AND " + whereSql;
                    }
                }
            }

            return f;
        }

        /// <summary>
        /// The is params valid.
        /// </summary>
        /// <param name="TemplateId">
        ///     The template id.
        /// </param>
        /// <param name="values">
        ///     The values.
        /// </param>
        /// <returns>
        /// The is params valid.
        /// </returns>
        public static bool IsParamsValid(string TemplateId, string[] values)
        {
            // f starts true, and the loop stops at the first field that sets it false, so a later
            // field can never turn an earlier failure back into success.
            bool f = true;
            // Field checks run only when both an id and values are given; no id with no values is
            // valid, any other combination is invalid, and a known-to-be-absent id with values is
            // invalid too.
            if (!string.IsNullOrEmpty(TemplateId) && values.Count() > 0)
            {
                List<QueryTemplate.FieldName> fieldNameList = QueryTemplate.GetSearchTemplatefields(TemplateId);
                if (fieldNameList != null && fieldNameList.Count() > 0)
                {
                    // Check every field value
                    for (int i = 0; i < fieldNameList.Count; i++)
                    {
                        QueryTemplate.FieldName fieldName = fieldNameList[i];
                        // FreeForm, CardType and CardStatus accept any text; BadgeType has no
                        // branch and leaves f unchanged, and fields past the end of values match
                        // no branch.
                        if (values.Count() > i && (fieldName == QueryTemplate.FieldName.FreeForm))
                        {
                            f = true;
                        }
                        else if (values.Count() > i && fieldName == QueryTemplate.FieldName.CardType)
                        {
                            // No need special check. It could be empty.
                            f = true;
                        }
                        else if (values.Count() > i && fieldName == QueryTemplate.FieldName.CardStatus)
                        {
                            // No need special check. It could be empty.
                            f = true;
                        }
                        else if (values.Count() > i && fieldName == QueryTemplate.FieldName.IssueIntervalDays)
                        {
                            string fieldValue = values[i];
                            // An empty value is accepted; otherwise it must parse as an int, so
                            // "30" and "-5" pass while "30 days" fails.
                            if (!string.IsNullOrEmpty(fieldValue))
                            {
                                int m = 0;
                                f = int.TryParse(fieldValue, out m);
                            }

                            if (!f)
                            {
                                break;
                            }
                        } 
                        else if (values.Count() > i && fieldName == QueryTemplate.FieldName.ExpireIntervalDays)
                        {
                            string fieldValue = values[i];
                            char seperator = ';';
                            if (!string.IsNullOrEmpty(fieldValue))
                            {
                                // One non-empty part must parse as an int; the whole string is
                                // parsed, so "30" passes but "30;" (one part by count) fails. Two
                                // parts must both parse as dates.
                                if (GetDataCount(fieldValue, seperator) == 1)
                                {
                                    int m = 0;
                                    f = int.TryParse(fieldValue, out m);
                                }
                                else if (GetDataCount(fieldValue, seperator) == 2)
                                {
                                    List<string> list = GetDataList(fieldValue, seperator);

                                    if (list != null && list.Count == 2)
                                    {
                                        string startDate = list[0];
                                        string endDate = list[1];

                                        DateTime dtStart, dtEnd;
                                        if (DateTime.TryParse(startDate, out dtStart) && DateTime.TryParse(endDate, out dtEnd))
                                        {
                                            // A start or end equal to DateTime.MinValue is
                                            // rejected, as is a start later than the end; equal
                                            // start and end pass.
                                            f = !(dtStart == DateTime.MinValue || dtEnd == DateTime.MinValue || DateTime.Compare(dtStart, dtEnd) > 0);
                                        }
                                        else
                                        {
                                            f = false;
                                        }
                                    }
                                }
                            }

                            // Values with three or more non-empty parts reach here with f
                            // unchanged.
                            if (!f)
                            {
                                break;
                            }
                        } 
                        else if (values.Count() > i && fieldName == QueryTemplate.FieldName.LastAccessIntervalDays)
                        {
                            string fieldValue = values[i];
                            // Same rule as the issue interval: empty passes, otherwise the value
                            // must parse as an int.
                            if (!string.IsNullOrEmpty(fieldValue))
                            {
                                int m = 0;
                                f = int.TryParse(fieldValue, out m);
                            }

                            if (!f)
                            {
                                break;
                            }
                        }
                    }
                }
                else
                {
                    f = false;
                }
            }
            else if (string.IsNullOrEmpty(TemplateId) && values.Count() == 0)
            {
                // No template and no values means there is nothing to check, which counts as
                // valid.
                f = true;
            }
            else
            {
                f = false;
            }

            return f;
        }
        #endregion
    }
}
