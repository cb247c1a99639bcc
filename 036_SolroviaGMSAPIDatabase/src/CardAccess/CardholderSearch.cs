/*
 * Builds and runs SQL text that searches cardholder records, counts them, and fills per-operator
 * helper tables used to filter those counts. Make_SQL_FROM_String supplies the join list and
 * Make_SQL_WHERE_String turns a CardSearchCriteria into and-joined predicates. GetCards and
 * GetCardsCount add optional extra clauses to these, run the query on a connection from
 * Connection.GetConnection, and map or count the rows. The forced access-item clause reads tables
 * named WhiteGAGs_operatorN and WhiteFAGs_operatorN, which the two Create...TableForOperator
 * methods truncate or create and then fill, so they must run for the same operator before a count
 * that applies that clause. All members are static and no state is kept between calls.
 */
using System;
using System.Collections;
using System.Text;
using System.Diagnostics;
using System.Data;
using System.Data.SqlClient;
using Solrovia.GMS_API.Database;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.Data.Message;
using Solrovia.GMS_API.Data.CardSearch;
using Solrovia.GMS_API.Utilities;
using Solrovia.GMS_API.RestrictedAccess;
using Solrovia.GMS_API.Partitioning;

namespace Solrovia.GMS_API.Database.CardAccess
{
    /// <summary>
    /// CardSearch operations here.
    /// </summary>
    public sealed class CardholderSearch
    {
        /// <summary>
        /// seal the constructor
        /// </summary>
        private CardholderSearch()
        {
        }

        /// <summary>
        /// Returns the predicates without the WHERE keyword, or an empty string when no criterion
        /// is set and fromId is null; both callers test for that empty string to decide whether to
        /// emit WHERE. howMany is not read here. For the string fields an empty value means no
        /// filter, while CardID null, PrintedNo equal to UInt64.MaxValue and ExpiresBefore null
        /// mean the same for those fields.
        /// </summary>
        private static string Make_SQL_WHERE_String(CardSearchCriteria criteria, int howMany, CardUniqueID fromId, bool bAsc, bool bInclusive)
        {
            StringBuilder where_string = new StringBuilder();
            // Records whether a predicate has already been written, so that " and " goes only
            // between predicates and never before the first one.
            bool bFirstItemPassed = false;

            if(criteria.CardID!=null)
            {
                bFirstItemPassed = true;
                // The card number is matched as a 16-character lowercase hex pattern: 10 digits of
                // CardCode, 2 of IssueNo, 4 of Facility. For example CardCode 26, IssueNo 255 and
                // Facility 1 give '000000001a__0001', where each underscore matches any single
                // character under LIKE.
                where_string.Append("cardinfo.CardNumber like '");
                where_string.AppendFormat( "{0}", criteria.CardID.CardCode.ToString("x10") );

                // IssueNo 255 acts as a wildcard and becomes two underscores instead of a hex
                // byte.
                if(criteria.CardID.IssueNo!=255)
                    where_string.AppendFormat( "{0}", criteria.CardID.IssueNo.ToString("x02") );
                else
                    where_string.Append("__");
                 
                // Facility 65535 acts as a wildcard and becomes four underscores; this branch also
                // closes the quoted pattern.
                if(criteria.CardID.Facility!=65535)
                    where_string.AppendFormat( "{0}'", criteria.CardID.Facility.ToString("x04") );
                else
                    where_string.Append("____'");
            }

            if(criteria.PrintedNo != UInt64.MaxValue)
            {
                int printedNoAsInt;
                if(bFirstItemPassed)
                    where_string.Append(" and ");
                else
                    bFirstItemPassed =true;

                // Values above Int32.MaxValue are sent as the signed reading of their low 32 bits:
                // 3000000000 minus 4294967296 wraps in UInt64, and the cast to int keeps the low
                // bits, giving -1294967296.
                if(criteria.PrintedNo > Int32.MaxValue)
                    printedNoAsInt =(int)(criteria.PrintedNo - (UInt64) UInt32.MaxValue -(UInt64)1);
                else
                    printedNoAsInt =(int)criteria.PrintedNo;

                where_string.AppendFormat("cardinfo.cardsrNo = {0}", printedNoAsInt );
            }

            // Names are matched with LIKE, so % and _ typed in the criterion act as wildcards;
            // single quotes are doubled first so the quoted literal stays closed.
            if(criteria.LastName!="")
            {
                string lastNameProcessed = substituteSingleQuote( criteria.LastName );
                if(bFirstItemPassed)
                    where_string.Append(" and ");
                else
                    bFirstItemPassed =true;

                where_string.AppendFormat("carddetail.LastName like '{0}'", lastNameProcessed );
            }

            if(criteria.FirstName!="")
            {
                string firstNameProcessed = substituteSingleQuote( criteria.FirstName );
                if(bFirstItemPassed)
                    where_string.Append(" and ");
                else
                    bFirstItemPassed =true;

                where_string.AppendFormat("carddetail.FirstName like '{0}'", firstNameProcessed );
            }

            if(criteria.PersonalID!="")
            {
                if(bFirstItemPassed)
                    where_string.Append(" and ");
                else
                    bFirstItemPassed =true;

                // PersonalID is compared with = rather than LIKE, so it must match exactly.
                where_string.AppendFormat("carddetail.PersonalID = '{0}'", substituteSingleQuote( criteria.PersonalID ) );
            }

            if(criteria.CardStatus!="")
            {
                if(bFirstItemPassed)
                    where_string.Append(" and ");
                else
                    bFirstItemPassed =true;

                where_string.AppendFormat("cardstatustypes.Name like '{0}'", substituteSingleQuote( criteria.CardStatus ) );
            }

            if(criteria.CardType!="")
            {
                if(bFirstItemPassed)
                    where_string.Append(" and ");
                else
                    bFirstItemPassed =true;

                where_string.AppendFormat("cardTypes.Name like '{0}'", substituteSingleQuote( criteria.CardType ) );
            }

            if(criteria.Department!="")
            {
                if(bFirstItemPassed)
                    where_string.Append(" and ");
                else
                    bFirstItemPassed =true;

                // The department test is parenthesised so that the extra OR for "<Undefined>"
                // stays inside this condition instead of binding with the surrounding ands; with
                // "<Undefined>" rows whose dept is 255 match as well as rows whose department name
                // matches.
                where_string.AppendFormat("(Department.Name like '{0}'", substituteSingleQuote( criteria.Department ) );
                if(criteria.Department.Equals("<Undefined>"))
                    where_string.Append(" OR carddetail.dept=255 ");
                where_string.Append(") ");
            }

            if(criteria.UserType!="")
            {
                if(bFirstItemPassed)
                    where_string.Append(" and ");
                else
                    bFirstItemPassed =true;

                where_string.AppendFormat("(CardUserTypes.Name like '{0}'", substituteSingleQuote( criteria.UserType ) );
                where_string.Append(") ");
            }

            // Unlike the blocks above, the separator is decided first and bFirstItemPassed is set
            // only after the predicate is written.
            if(criteria.ExpiresBefore != null)
            {
                if(bFirstItemPassed)
                    where_string.Append(" and ");

                // A Date of 0 selects cards whose validdateto is stored as '0'.
                if (criteria.ExpiresBefore.Date==0)
                    where_string.AppendFormat("cardinfo.validdateto = '0' ");
                else
                {
                    // If the limit is today or later, cards expiring between today and the limit
                    // are selected; if it is already past, every card with a nonzero expiry up to
                    // the limit is selected.
                    if(criteria.ExpiresBefore.ToDateTime(false) >= DateTime.Today)
                    {
                        where_string.AppendFormat("cardinfo.validdateto >= '{0}' AND cardinfo.validdateto <= '{1}'",
                            new GmsDateTime(DateTime.Today).Date,
                            criteria.ExpiresBefore.Date);
                    }
                    else
                    {
                        where_string.AppendFormat("cardinfo.validdateto > '0' AND cardinfo.validdateto <= '{0}'",
                            criteria.ExpiresBefore.Date);
                    }
                }
                bFirstItemPassed =true;
            }

			// fromId acts as a paging cursor: ascending searches take card numbers above it and
			// descending ones take numbers below it, with the bound included when bInclusive is
			// set. It is compared in the same encoded string form that CardEncoded.ToCardID parses
			// back in GetCards.
			if (fromId != null)
			{
                if (bFirstItemPassed)
                    where_string.Append(" and ");

				if (bAsc)
				{
					where_string.Append("cardinfo.cardnumber >") ;
					if (bInclusive)
					{
						where_string.Append("=");
					}
					where_string.AppendFormat(" '{0}'", CardEncoded.ToString(fromId));
				}
				else
				{
					where_string.Append("cardinfo.cardnumber <") ;
					if (bInclusive)
					{
						where_string.Append("=");
					}
					where_string.AppendFormat(" '{0}'", CardEncoded.ToString(fromId));
				}
			}
            return where_string.ToString();
        }

        /// <summary>
        /// Doubles every single quote so the text can sit inside a SQL string literal; for example
        /// O'Neil becomes O''Neil. A null argument is returned unchanged.
        /// </summary>
        private static string substituteSingleQuote(string str)
        {
            if(str == null)
                return str;

            for(int ii=0; ii<str.Length; ii++)
            {
                if(str[ii]=='\'')
                {
                    string head = str.Substring(0, ii);
                    head += "'" ;
                    head += str.Substring(ii);
                    str = head;
                    // After the insert, position ii holds the new quote and ii+1 holds the
                    // original one; this extra step, together with the loop increment, moves past
                    // both, which stops the same quote from being doubled over and over.
                    ii++;
                }
            }

            return str;
        }

        /// <summary>
        /// cardinfo is inner-joined to carddetail, so only cards with a detail row can appear,
        /// while the lookup tables are left-joined, so a card with no status, department or type
        /// still appears with nulls. The two access tables are joined only on request; a card with
        /// several access rows then appears once per row, which is why GetCardsCount groups by card
        /// number in that mode.
        /// </summary>
        private static string Make_SQL_FROM_String(bool bForceAccessItemFiltering)
        {
            StringBuilder from_string = new StringBuilder();
            from_string.Append("cardinfo inner join carddetail on cardinfo.cardnumber=carddetail.cardnumber ");
            if (bForceAccessItemFiltering)
            {
                from_string.Append("left outer join cardaccessinfo on cardinfo.cardnumber=cardaccessinfo.cardnumber ");
                from_string.Append("left outer join tempcardaccessinfo on cardinfo.cardnumber=tempcardaccessinfo.cardnumber ");
            }
            from_string.Append("left outer join cardstatustypes on cardinfo.status=cardstatustypes.id ");
            from_string.Append("left outer join department on carddetail.dept = department.id ");
            from_string.Append("left outer join cardTypes on cardinfo.cardType = cardTypes.id ");
            // The user type comes from the low four bits of flags1; for example flags1 0x23
            // matches user type 3.
            from_string.Append("left outer join cardUserTypes on (cardinfo.flags1&0xf=cardUserTypes.Id) ");
            return from_string.ToString( );
        }

        /// <summary>
        /// Returns CardSearchResultEntry objects for cards that match the criteria, the fromId
        /// cursor and the raw ExtraWhereClause, at most howMany of them when howMany is not 0. The
        /// query is sorted on card number in the requested direction, so TOP picks the rows nearest
        /// the cursor, and the list is then reversed for descending searches.
        /// </summary>
        public static ArrayList GetCards(
            CardSearchCriteria criteria,
            int howMany, // 0 for all
            CardUniqueID fromId, bool bAsc, bool bInclusive,
            string ExtraWhereClause)
        {
            StringBuilder query = new StringBuilder();
            ArrayList result = new ArrayList();

            // build query

            if( howMany == 0)
                query.Append("select cardinfo.cardnumber, carddetail.lastname, carddetail.Firstname,");
            else
                query.AppendFormat("select top {0} cardinfo.cardnumber, carddetail.lastname, carddetail.Firstname,", howMany);

            // The column order fixes the indexes 0 to 6 that the read loop below uses.
            query.Append("cardstatustypes.Name, cardinfo.cardtype, department.Name, ");

            // let's inform of the validity status. will calc this outside SQL, based on date
            query.Append("cardinfo.ValidDateTo ");

            // FROM
            query.Append(" FROM ");
            // Access tables are never joined here, so an ExtraWhereClause that refers to
            // CardAccessInfo or TempCardAccessInfo cannot be used with this method.
            query.Append(Make_SQL_FROM_String(false));

            StringBuilder where_string = new StringBuilder(Make_SQL_WHERE_String(
                criteria, howMany, fromId, bAsc, bInclusive));

            string cooked_where_clause = ExtraWhereClause ;

            // The extra clause is appended unchanged after AND, so the caller must parenthesise
            // any OR inside it to keep it from binding with the other predicates.
            if (cooked_where_clause != null && cooked_where_clause!="")
            {
                if (where_string.Length >0)
                {
                    where_string.Append(" AND ");
                }
                where_string.Append(cooked_where_clause);
            }

            if(where_string.Length > 0)
            {
                query.Append(" WHERE ");
                query.Append( where_string );
            }
            // end of where clause

            // order by to make the data consistent for what ever is being returned.
            if (bAsc)
                query.Append("\norder by 1");
            else
                query.Append("\norder by 1 desc");

            Trace.WriteLine("GetCards() query:"+query.ToString());

            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    SqlDataReader reader;

                    try
                    {
                        reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, query.ToString());
                    }
                    catch (Exception ex)
                    {
                        GmsAppDatabaseTrace.trace("Failed ExecuteReader in GetCards()" + ex.ToString());	
                        throw ex;
                    }

                    while(reader.Read() )
                    {
                        try
                        {
                            // Any failure while mapping a row skips only that row: an unparsable
                            // card number, a cardtype value that is not boxed as a byte, or a null
                            // or non-numeric ValidDateTo that makes Int32.Parse throw.
                            CardUniqueID CardID = CardEncoded.ToCardID(reader.GetValue(0).ToString() );

                            string cardholder_LastName = reader.GetValue(1).ToString();
                            string cardholder_Firstname = reader.GetValue(2).ToString();
                            string cardholder_StatusString = reader.GetValue(3).ToString();
                            byte cardTypeID = (byte) reader.GetValue(4);
                            string cardholder_DepartmentString =reader.GetValue(5).ToString();

                            // ValidDateTo is read as an integer date value and turned into display
                            // text by GmsDateTime.ToDateString.
                            string cardholder_ValidityDateString = GmsDateTime.ToDateString( 
                                Int32.Parse( reader.GetValue(6).ToString() ) );

                            CardSearchResultEntry TempRetdCardHolder = 
                                new CardSearchResultEntry(CardID, cardholder_LastName, cardholder_Firstname, cardholder_StatusString, 
                                cardTypeID, cardholder_DepartmentString,cardholder_ValidityDateString
							    );
						    result.Add(TempRetdCardHolder);
                        }
                        catch
                        {
                            // ignore this corrupted card
                        }
                    }

                    reader.Close();
                } 
                catch (Exception ex)
                {
                    // Every failure in this block, including the ExecuteReader failure already
                    // traced above, reaches the caller as this ApplicationException with a fixed
                    // message and no inner exception.
                    throw new ApplicationException("Failed CardSearch operation. Is GMS DB on-line? Contact system administrator immediately.");
                }
                finally
                {
                    conn.Close();
                }
            }

            // we need to reverse the array, if searching descending
            if(!bAsc && result.Count>0)
                result.Reverse();
                                                                              
            // In both directions the list ends up ascending by card number; bAsc only chooses
            // which side of fromId is fetched.
            return result;
        }

        /// <summary>
        /// Builds a clause limiting cards to the given card-code ranges and card-type ranges; each
        /// set of ranges is OR-joined and the two sets are AND-joined, and the result is empty when
        /// both are null. One range from 0x10 to 0x20 gives " ((cardinfo.cardnumber in (select
        /// cc.cardnumber from cardcode cc where (cc.cardcode between 0x00000010 and 0x00000020)
        /// )))".
        /// </summary>
        public static string CreateWhereClauseForCardRangeAndTypePartitioning(PartitioningInfo PartngInfo)
        {
            StringBuilder sbClause = new StringBuilder();

            if (PartngInfo.CardRanges != null)
            {
                sbClause.Append(" ((cardinfo.cardnumber in (select cc.cardnumber from cardcode cc where ");

                for (int ii = 0; ii < PartngInfo.CardRanges.Length; ii++)
                {
                    sbClause.Append("(cc.cardcode between 0x" + PartngInfo.CardRanges[ii].start.ToString("X8")
                            + " and 0x" + PartngInfo.CardRanges[ii].end.ToString("X8") + ") OR");
                }

                // Removes the " OR" left after the last range.
                sbClause.Remove(sbClause.Length - 3, 3); //remove last OR

                sbClause.Append(" )))");
            }

            if (PartngInfo.CardTypeRange != null)
            {
                if (PartngInfo.CardRanges != null)
                {
                    sbClause.Append(" AND ");
                }

                sbClause.Append(" (");
                for (int ii = 0; ii < PartngInfo.CardTypeRange.Length; ii++)
                {
                    // cardTypes is the alias joined by Make_SQL_FROM_String, so this clause
                    // depends on that join being present in the query.
                    sbClause.Append(" (cardTypes.ID between " + PartngInfo.CardTypeRange[ii].start +
                        " and " + PartngInfo.CardTypeRange[ii].end + ") OR");
                }

                sbClause.Remove(sbClause.Length - 3, 3); //remove last OR

                sbClause.Append(" )");
            }

            return sbClause.ToString();
        }


        /// <summary>
        /// Returns an empty string only when PartngInfo is given and its SitesConstraint is off; a
        /// null PartngInfo still yields the clause. Each of the four tests passes a card when its
        /// access column is null, which covers a card with no row from the left join, or is 0, or
        /// is listed in the operator's white table. The query must join both access tables and the
        /// white tables must already exist.
        /// </summary>
        public static string CreateWhereClauseForForcedAccessItemFiltering(PartitioningInfo PartngInfo, ushort operatorID)
        {
            if ( (PartngInfo != null) && (! PartngInfo.SitesConstraint)) return "";

            //The white list is associated to operatorID , and thus the white list table is unique to operatorID
            StringBuilder sbClause = new StringBuilder();

            // The operator number forms part of the table name; operator 7 reads
            // WhiteGAGs_operator7.
            sbClause.AppendFormat(" (CardAccessInfo.GagNo is NULL OR CardAccessInfo.GagNo = 0 OR CardAccessInfo.GagNo in (select * from WhiteGAGs_operator{0})) ",operatorID) ;
            sbClause.AppendFormat(" AND (CardAccessInfo.FagNo is NULL OR CardAccessInfo.FagNo = 0 OR CardAccessInfo.FagNo in (select * from WhiteFAGs_operator{0})) ",operatorID) ;
            sbClause.AppendFormat(" AND (TempCardAccessInfo.GagNo is NULL OR TempCardAccessInfo.GagNo = 0 OR TempCardAccessInfo.GagNo in (select * from WhiteGAGs_operator{0})) ",operatorID) ;
            sbClause.AppendFormat(" AND (TempCardAccessInfo.FagNo is NULL OR TempCardAccessInfo.FagNo = 0 OR TempCardAccessInfo.FagNo in (select * from WhiteFAGs_operator{0})) ",operatorID) ;

            return sbClause.ToString();
        }

        /// <summary>
        /// Leaves WhiteGAGs_operatorN holding exactly the given ids: an existing table is
        /// truncated, a missing one is created, and the ids are then bulk-copied in. Each element
        /// of ids must be a boxed int, since unboxing any other type throws. This table has no key,
        /// so duplicate ids are kept.
        /// </summary>
        public static void CreateWhiteGAGsTableForOperator(ushort operatorID, ArrayList ids)
        {
            string tableName = "WhiteGAGs_operator" + operatorID.ToString();
            StringBuilder sbSQLCreate = new StringBuilder();
            sbSQLCreate.AppendFormat("if exists (select * from sysobjects where id=OBJECT_ID('{0}')) truncate table {0}; else CREATE TABLE {0} (GagID INT)", tableName);

            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    // The create-or-truncate must finish before the bulk copy, which needs the
                    // table to exist.
                    SqlDataAccess.ExecuteNonQuery(conn, CommandType.Text, sbSQLCreate.ToString());

                    //Create DataTable
                    DataTable surrogateTable = new DataTable(tableName);

                    //Define Columns
                    surrogateTable.Columns.Add(new DataColumn("GagID", typeof(Int32)));               
                    surrogateTable.AcceptChanges();

                    //Assign new pkID
                    for (int i = 0; i < ids.Count; i++)
                    {
                        Int32 gagID = (int)ids[i];
                        DataRow surrogateRow = surrogateTable.NewRow();
                        surrogateRow[0] = gagID;
                        surrogateTable.Rows.Add(surrogateRow);
                        surrogateTable.AcceptChanges();
                    }

                    // No column mappings are set, so the single DataTable column goes into the
                    // table's single column by position.
                    using (SqlBulkCopy bulkCopy = new SqlBulkCopy(conn, SqlBulkCopyOptions.Default, null))
                    {
                        //Assign DataTable name     
                        bulkCopy.DestinationTableName = tableName;
                        bulkCopy.WriteToServer(surrogateTable);
                    }
                }
                catch (Exception ex)
                {
                    // A failure is traced and then passed on to the caller; ids copied before the
                    // failure may stay in the table.
                    GmsAppDatabaseTrace.trace("Failed ExecuteNonQuery in CreateWhiteGAGsTableForOperator()" + ex.ToString());
                    throw ex;
                }
                finally
                {
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// Works like CreateWhiteGAGsTableForOperator but for WhiteFAGs_operatorN.
        /// </summary>
        public static void CreateWhiteFAGsTableForOperator(ushort operatorID, ArrayList ids)
        {
            string tableName = "WhiteFAGs_operator" + operatorID.ToString();
            StringBuilder sbSQLCreate = new StringBuilder();
            // Unlike the GAG table, FagID is a primary key, so an ids list with duplicates makes
            // the bulk copy fail.
            sbSQLCreate.AppendFormat("if exists (select * from sysobjects where id=OBJECT_ID('{0}')) truncate table {0}; else CREATE TABLE {0} (FagID INT PRIMARY KEY)", tableName);

            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    SqlDataAccess.ExecuteNonQuery(conn, CommandType.Text, sbSQLCreate.ToString());

                    //Create DataTable
                    DataTable surrogateTable = new DataTable(tableName);

                    //Define Columns
                    surrogateTable.Columns.Add(new DataColumn("FagID", typeof(Int32)));
                    surrogateTable.AcceptChanges();

                    //Assign new pkID
                    for (int i = 0; i < ids.Count; i++)
                    {
                        Int32 fagID = (int)ids[i];
                        DataRow surrogateRow = surrogateTable.NewRow();
                        surrogateRow[0] = fagID;
                        surrogateTable.Rows.Add(surrogateRow);
                        surrogateTable.AcceptChanges();
                    }

                    using (SqlBulkCopy bulkCopy = new SqlBulkCopy(conn, SqlBulkCopyOptions.Default, null))
                    {
                        //Assign DataTable name     
                        bulkCopy.DestinationTableName = tableName;
                        bulkCopy.WriteToServer(surrogateTable);
                    }
                }
                catch (Exception ex)
                {
                    GmsAppDatabaseTrace.trace("Failed ExecuteNonQuery in CreateWhiteFAGsTableForOperator()" + ex.ToString());
                    throw ex;
                }
                finally
                {
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// Gets number of records that you'll gonna get, if you query for cards with given criteria
        /// </summary>
        /// <param name="criteria"></param>
        /// <param name="PartngInfo"></param>
        /// <param name="bForceAccessLevelFiltering"></param>
        /// <param name="bPartitioningOn"></param>
        /// <param name="operatorId">needed if bForceAccessLevelFiltering is true</param>
        /// <returns></returns>
        public static int GetCardsCount(ushort operatorId, CardSearchCriteria criteria, 
            bool bPartitioningOn, bool bForceAccessLevelFiltering, PartitioningInfo PartngInfo)
        {
            // When PartngInfo is given, access filtering stays on only if its SitesConstraint is
            // set; with a null PartngInfo the flag is used as passed.
            if (PartngInfo != null) bForceAccessLevelFiltering &= PartngInfo.SitesConstraint;

            StringBuilder query = new StringBuilder();

            //number of rows returned by query is based on number of records in the joined tables used in query
            //if Access Level filtering is on we replicate each card's record according to number of access items assigned to each card
            if (bForceAccessLevelFiltering)
                query.Append("SELECT COUNT(*) FROM (SELECT cardinfo.CardNumber FROM ") ;
            else
                query.Append("SELECT COUNT(*) FROM ") ;

            //Create SQL 'From' clause based on what table(s) we wish to query
            //note that we use information of whether or not Access Level Filtering is on
            query.Append(Make_SQL_FROM_String(bForceAccessLevelFiltering));

            //Create SQL 'WHERE' clause paramters based on filtering criteria
            StringBuilder where_string = new StringBuilder(Make_SQL_WHERE_String(criteria, 0, null, true, true ));

            //Join that parameter string with 'and' keyword to above
            string add_where = "";
            // The partition clause is added only when partitioning is on and PartngInfo is
            // present.
            if (bPartitioningOn && PartngInfo != null)
            {
                add_where = CreateWhereClauseForCardRangeAndTypePartitioning(PartngInfo) ;
            }

            string add_where_2;
            if (bForceAccessLevelFiltering)
            {
                add_where_2 = CreateWhereClauseForForcedAccessItemFiltering(PartngInfo, operatorId);
                if(add_where_2.Length > 0)
                {
                    if(add_where.Length != 0) add_where += " AND ";
                    add_where += add_where_2;
                }
            }

            if(add_where.Length > 0)
            {
                if(where_string.Length != 0)  where_string.Append(" AND ");
                where_string.Append(add_where);
            }

            // When access filtering is on, the forced clause is never empty, because the flag
            // survives only when PartngInfo is null or SitesConstraint is set. So where_string is
            // non-empty and the subquery opened above is always closed here.
            if(where_string.Length!=0)
            {
                query.Append(" WHERE ");
                query.Append( where_string );

                // Grouping folds the repeated rows from the access joins into one per card before
                // the outer COUNT(*); a card with three access rows counts once.
                if (bForceAccessLevelFiltering)
                    query.Append(" GROUP BY cardinfo.CardNumber ) AS ListOfCards");
            }

            int n;
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    // COUNT(*) comes back as a boxed int, which the unboxing cast requires.
                    n = (int)SqlDataAccess.ExecuteScalar(conn, CommandType.Text, query.ToString());
                }
                catch (Exception ex)
                {
                    GmsAppDatabaseTrace.trace("Failed ExecuteScalar in GetCardsCount()" + ex.ToString());
                    throw ex;
                }
                finally
                {
                    conn.Close();
                }
            }

            Trace.WriteLine("GetCardsCount() query:" + query.ToString() + "  returned " + n + " records.");

            return n;
        }
    }
}
