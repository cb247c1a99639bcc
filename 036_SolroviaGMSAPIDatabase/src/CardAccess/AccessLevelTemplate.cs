/*
 * Builds a ReadersAndFloorsAccess set from the rows of a named access level template. One query
 * returns every group pair for the template, and each row goes either into the temporary slots,
 * together with its start and end days, or into the permanent slots. The two kinds keep separate
 * running indexes. The caller gets null when the template has no rows or anything fails, otherwise
 * the filled set.
 */
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;

using Solrovia.GMS_API;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.AccessControl.AccessCard;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.Utilities;

namespace Solrovia.GMS_API.Database.CardAccess
{
    /// <summary>
    /// Summary description for AccessLevelTemplate.
    /// </summary>
    public sealed class AccessLevelTemplate
    {
        public static ReadersAndFloorsAccess GetTemplate(string altName)
        {
            bool foundAccess = false;
            ReadersAndFloorsAccess bulkAccess = new ReadersAndFloorsAccess();
            StringBuilder sb = new StringBuilder();
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    // Single quotes in the name are doubled so that a name such as Night's Shift
                    // stays one SQL literal; a null name is matched as the empty string.
                    sb.AppendFormat("select GagNo,FagNo,StartDay,EndDay from ACCESSLEVELTEMPLATE where TemplateName = '{0}'", (altName ?? string.Empty).Replace("'", "''"));
                    SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                    // ii numbers temporary slots and jj numbers permanent slots, and they advance
                    // independently: rows (1,2,0,0) then (3,4,10,20) fill permanent slot 0 with
                    // groups 1 and 2, and temporary slot 0 with groups 3 and 4 over days 10 to 20.
                    int ii = 0;
                    int jj = 0;
                    while (reader.Read())
                    {
                        foundAccess = true;
                        int gagNo = reader.GetInt32(0);
                        int fagNo = reader.GetInt32(1);
                        int stDay = reader.GetInt32(2);
                        int etDay = reader.GetInt32(3);

                        // StartDay and EndDay values  below are stored as days, so:
                        //   if they are > 0, there are TEMPORARY access for the GAG/FAG
                        //   otherwise they are PERMANENT access for specific card number
                        if (stDay != 0 && etDay != 0)
                        {                           
                            // This branch needs both days to be nonzero; each day number becomes a
                            // GmsDateTime for the slot.
                            bulkAccess.SetStartTempDate(ii, new GmsDateTime(stDay));
                            bulkAccess.SetEndTempDate(ii, new GmsDateTime(etDay));
                            bulkAccess.SetTempGagPassport(ii, new Passport((Passport)gagNo));
                            bulkAccess.SetTempFagPassport(ii, new Passport((Passport)fagNo));
                            ii++;
                        }
                        else
                        {
                            // A row lands here when either day is zero, so (5,6,10,0) is stored as
                            // permanent even though it has a start day.
                            bulkAccess.SetGagPassport(jj, new Passport((Passport)gagNo));
                            bulkAccess.SetFagPassport(jj, new Passport((Passport)fagNo));
                            jj++;
                        }
                    }
                    reader.Close();
                    reader = null;
                }
                catch (Exception ex)
                {
                    // The exception is traced rather than rethrown, and the caller sees only the
                    // null result.
                    GmsAppDatabaseTrace.trace(ex.ToString());
                    foundAccess = false;
                }
                finally
                {
                    conn.Close();
                }
                // foundAccess is set on the first row read and cleared on any exception, so a
                // partly filled set is never returned.
                return foundAccess ? bulkAccess : null;
            }
        }
    }
}
