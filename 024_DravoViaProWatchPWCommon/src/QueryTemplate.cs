using System;
using System.Collections.Generic;
using System.Xml.Serialization;


namespace DravoVia.ProWatch.PWCommon
{
    public class QueryTemplate
    {
        #region Enum and private members.

        /// <summary>
        /// The search field names enum.
        /// </summary>
        public enum FieldName
        {
            [XmlEnum(Name = "FreeForm")]
            FreeForm,
            [XmlEnum(Name = "CardType")]
            CardType,
            [XmlEnum(Name = "CardStatus")]
            CardStatus,
            [XmlEnum(Name = "IssueIntervalDays")]
            IssueIntervalDays,
            [XmlEnum(Name = "ExpireIntervalDays")]
            ExpireIntervalDays,
            [XmlEnum(Name = "LastAccessIntervalDays")]
            LastAccessIntervalDays,
            [XmlEnum(Name = "BadgeType")]
            BadgeType
        }

        /// <summary>
        /// The search templates.
        /// </summary>
        private static readonly Dictionary<string, List<FieldName>> SearchTemplateMap = new Dictionary<string, List<FieldName>>();

        /// <summary>
        /// The init flag.
        /// </summary>
        private static bool initFlag = false;

        #endregion

        #region Initialize search template

        /// <summary>
        /// The init search template map.
        /// </summary>
        private static void InitSearchTemplateMap()
        {
            if (!QueryTemplate.initFlag)
            {
                QueryTemplate.initFlag = true;
                // "Basic Search"
                QueryTemplate.SearchTemplateMap.Add(
                    "89253773-5A92-4BF9-B6A0-97AA50914E31",
                    new List<FieldName> { FieldName.FreeForm, FieldName.FreeForm, FieldName.FreeForm, 
                    FieldName.FreeForm });

                // "Extended Search"
                QueryTemplate.SearchTemplateMap.Add(
                    "368440E8-D714-4017-8ACE-B650F29185D8",
                    new List<FieldName> { FieldName.FreeForm, FieldName.FreeForm, FieldName.FreeForm, 
                    FieldName.FreeForm, FieldName.BadgeType, FieldName.CardStatus, 
                    FieldName.IssueIntervalDays });

                // "Badge Reports" 
                QueryTemplate.SearchTemplateMap.Add(
                    "597CAF8B-469E-4DB1-92E3-E85C4C58E6FB",
                    new List<FieldName> { FieldName.CardType, FieldName.CardStatus, 
                    FieldName.IssueIntervalDays, FieldName.ExpireIntervalDays, 
                    FieldName.LastAccessIntervalDays });
            }
        }

        /// <summary>
        /// Get the field list depend on which search template is using.
        /// </summary>
        /// <param name="TemplateId">
        /// The template id.
        /// </param>
        /// <returns>
        /// The get template fields list depend on which search template is using.
        /// </returns>
        public static List<FieldName> GetSearchTemplatefields(string TemplateId)
        {
            List<FieldName> f = null;

            QueryTemplate.InitSearchTemplateMap();
            if (QueryTemplate.SearchTemplateMap.ContainsKey(TemplateId))
            {
                f = QueryTemplate.SearchTemplateMap[TemplateId];
            }

            return f;
        }

        #endregion Initialize search template

        #region BADGE filter template

        /// <summary>
        /// The badge filter template using a sub query.
        /// </summary>
        public static string BADGECTEMPLATE =
            "(BADGE.ID IN ( SELECT BADGE_C.ID FROM BADGE_C {0}  WHERE {1} ))";

        public static string COUNTBADGECTEMPLATE = "{0} WHERE {1}";

        #endregion BADGE filter template
    }
}
