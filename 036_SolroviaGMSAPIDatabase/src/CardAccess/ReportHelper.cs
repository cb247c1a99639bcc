/*
 * Fills a per-operator table with the distinct card codes of cards listed in CardsInSite that have
 * no site row outside the operator's site ranges. One "not between" predicate per range is joined
 * with AND, so a row matches when its site lies outside every range; cards that have such a row
 * are left out. The result is truncated-or-created into PartionedWhiteCards_operatorN and then
 * bulk-copied in over one connection.
 */
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using Solrovia.GMS_API.Database;
using Solrovia.GMS_API.Data.Message;
using Solrovia.GMS_API.Utilities;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.Data.CardSearch;
using Solrovia.GMS_API.Partitioning;

namespace Solrovia.GMS_API.Database.CardAccess
{
    /// <summary>
    /// Card search reporting here.
    /// </summary>
    public sealed class ReportHelper
    {
        /// <summary>
        /// seal the constructor
        /// </summary>
        private ReportHelper()
        {
        }

        /// <summary>
        /// Create partioned white cards associated to the operatorID
        /// </summary>
        /// <param name="operatorID"></param>
        /// <param name="partngInfo"></param>
        public static void CreatePartionedWhiteCardsTableForOperator(UInt16 operatorID, PartitioningInfo partngInfo)
        {
            // partngInfo must not be null; it is read here with no null check.
            StringBuilder sbWhere = new StringBuilder();
            if (partngInfo.SiteRanges != null && partngInfo.SiteRanges.Length > 0)
            {
                for (int ii = 0; ii < partngInfo.SiteRanges.Length; ii++)
                {
                    sbWhere.Append(" (v.SiteNo not between " + partngInfo.SiteRanges[ii].start +
                        " and " + partngInfo.SiteRanges[ii].end + ") AND");
                }

                // Removes the " AND" left after the last range.
                sbWhere.Remove(sbWhere.Length - 3, 3); //remove last AND
            }
            else
                sbWhere.Append("v.SiteNo > v.SiteNo"); //returns empty whitelist

            StringBuilder sbSQLSelect = new StringBuilder();
            sbSQLSelect.Append("select t.CardNumber, t.CardCode, t.IssueNo, t.Facility from(");
            sbSQLSelect.Append("select distinct cc.CardNumber, cc.CardCode, cc.IssueNo, cc.Facility from dbo.CardsInSite v join dbo.CARDCODE cc on v.CardNumber = cc.CardNumber ");
            sbSQLSelect.Append(
                String.Format("where cc.CardNumber not in (select distinct v.CardNumber from dbo.CardsInSite v where ({0}))) t ",sbWhere.ToString())
            );

            string tableName = "PartionedWhiteCards_operator" + operatorID.ToString();
            StringBuilder sbSQLCreate = new StringBuilder();
            sbSQLCreate.AppendFormat("if exists (select * from sysobjects where id=OBJECT_ID('{0}')) truncate table {0}; else CREATE TABLE {0} (CardNumber varchar(17), CardCode int, IssueNo tinyint, Facility smallint, PrintedNo int)", tableName);

            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    // ExecuteScalar here only runs the create-or-truncate; its return value is not
                    // used.
                    SqlDataAccess.ExecuteScalar(conn, CommandType.Text, sbSQLCreate.ToString());

                    DataTable surrogateTable = 
                        SqlDataAccess.ExecuteDataset(conn, CommandType.Text, sbSQLSelect.ToString()).Tables[0];

                    // The select returns four columns and no column mappings are set, so the copy
                    // fills the table's first four columns by position and PrintedNo gets no value
                    // from it.
                    using (SqlBulkCopy bulkCopy = new SqlBulkCopy(conn, SqlBulkCopyOptions.Default, null))
                    {
                        //Assign DataTable name     
                        bulkCopy.DestinationTableName = tableName;
                        bulkCopy.WriteToServer(surrogateTable);
                    }
                }
                catch (Exception ex)
                {
                    GmsAppDatabaseTrace.trace("Failed ExecuteNonQuery in CreatePartionedWhiteCardsTableForOperator()" + ex.ToString());
                    throw ex;
                }
                finally
                {
                    conn.Close();
                }
            }
        }
    }
}
