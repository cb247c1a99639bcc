/*
 * Loads global reader groups (GRG) from GlobalReaderGroup and their reader and time-zone entries
 * from GlobalReaderGroupcfg, joining site_reader and tzonegroup for display names. Paging methods
 * take a start number and a count, write group numbers into SQL as 8-digit hexadecimal literals,
 * and return Passport lists or ID lists. GetGRGs chains GetListOfGRGIds with GetRangeOfGRGsByIds
 * to load full groups for one page. GetListOfGRGs and GetRangeOfGRGsByIds fold rows sorted by
 * grgno into one GRG per number. Name and ID lookups swallow errors; the list methods rethrow
 * them.
 */
using Solrovia.GMS_API.AccessControl.ReaderAccess;
using Solrovia.GMS_API.Database.Common;
using Solrovia.GMS_API.Databases.AccessControl;
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace Solrovia.GMS_API.Database.CardAccess
{
    public sealed class GlobalReaderGroup
    {
        private GlobalReaderGroup()
        {
        }

        /// <summary>
        /// The return value reports whether a row was read, and name is set only in that case. A
        /// NULL Name makes GetString throw, which is swallowed, so the result is false and name
        /// keeps the caller's value.
        /// </summary>
        public static bool GetGRGNameById(int grgno, ref string name)
        {
            bool found = false;
            try
            {
                string cmdText = "select Name from GlobalReaderGroup where grgno=" + grgno.ToString();
                IDataReader readerAsIdataReader = SqlDataAccess.ExecuteReader(CommandType.Text, cmdText);
                if (readerAsIdataReader.Read())
                {
                    name = readerAsIdataReader.GetString(0);
                    found = true;
                }
                readerAsIdataReader.Close();
            }
            catch
            {
            }
            finally
            {
            }
            return found;
        }

        /// <summary>
        /// Returns -1, not 0, when nothing matches or on any error, because a null or non-int
        /// scalar makes the cast throw. TOP 1 keeps a single match when the LIKE pattern matches
        /// several groups.
        /// </summary>
        public static int GetGRGIdByName(string name)
        {
            int grgId;
            try
            {
                StringBuilder stringBuilder = new StringBuilder();
                stringBuilder.AppendFormat("select top 1 grgno from GlobalReaderGroup where name like '{0}'", (name ?? string.Empty).Replace("'", "''"));
                grgId = (int)SqlDataAccess.ExecuteScalar(CommandType.Text, stringBuilder.ToString());
            }
            catch
            {
                grgId = -1;
            }
            finally
            {
            }
            return grgId;
        }

        /// <summary>
        /// Returns null when the group is missing or has an empty name, or when loading its access
        /// entries throws. Otherwise the GRG carries the list from GetReaderAccessById.
        /// </summary>
        public static GRG GetGRG(int id)
        {
            GRG grg = new GRG(id, "");
            try
            {
                string grgName = "";
                bool found = GlobalReaderGroup.GetGRGNameById(id, ref grgName);
                grg.Name = grgName;
                if (!found || grg.Name == null || grg.Name == string.Empty)
                    grg = null;
                else
                    grg.ReaderAccess = GlobalReaderGroup.GetReaderAccessById(id);
            }
            catch
            {
                grg = null;
            }
            finally
            {
            }
            return grg;
        }

        /// <summary>
        /// Returns one CardReaderAndTimezone per distinct site/reader/time-zone row of the group,
        /// ordered by those three. The left outer joins keep entries whose reader or time-zone
        /// group has no row, giving them an empty name. GetInt16 and GetByte require smallint and
        /// tinyint columns.
        /// </summary>
        public static ArrayList GetReaderAccessById(int grgno)
        {
            ArrayList arrayList = new ArrayList();
            StringBuilder stringBuilder = new StringBuilder();

            using (SqlConnection connection = Connection.GetConnection())
            {
                try
                {
                    stringBuilder.Append("select distinct g.siteno, g.readerno, g.tzoneno, s.readername,t.GroupName from ");
                    stringBuilder.Append("GlobalReaderGroupcfg g ");
                    stringBuilder.Append("left outer join site_reader s on (g.readerno=s.readerno ");
                    stringBuilder.Append("and g.siteno=s.siteno) ");
                    stringBuilder.Append("left outer join tzonegroup t on g.tzoneno = t.groupno ");

                    stringBuilder.AppendFormat("where grgno={0}", grgno);
                    stringBuilder.Append(" order by 1,2,3");

                    IDataReader reader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, stringBuilder.ToString());
                    while (reader.Read())
                    {
                        arrayList.Add(new CardReaderAndTimezone(reader.GetInt16(0), reader.GetByte(1), reader.GetByte(2), reader.GetValue(3).ToString(), reader.GetValue(4).ToString()));
                    }
                    reader.Close();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    connection.Close();
                }
            }
            return arrayList;
        }

        /// <summary>
        /// Pages through groups in either direction: howMany 0 drops the TOP limit and sGrgNo 0
        /// drops the bound. A descending read takes the groups at or below sGrgNo from the top down
        /// and then reverses them, so the caller always gets ascending order. With groups 1 to 10,
        /// (8, 3, false) reads 8, 7, 6 and returns 6, 7, 8.
        /// </summary>
        public static ArrayList GetListOfGRGPassports(int sGrgNo, int howMany, bool bAsc)
        {
            ArrayList arrayList = new ArrayList();

            using (SqlConnection connection = Connection.GetConnection())
            {
                try
                {
                    StringBuilder stringBuilder = new StringBuilder();
                    if (howMany != 0)
                        stringBuilder.AppendFormat("Select top {0} grgno, name from globalreadergroup ", howMany.ToString());
                    else
                        stringBuilder.Append("Select grgno, name from globalreadergroup ");

                    if (bAsc)
                    {
                        // The start is written as an 8-digit hexadecimal literal; for example, 255
                        // becomes 0x000000ff.
                        if (sGrgNo != 0)
                            stringBuilder.AppendFormat("where grgno >= 0x{0} ", sGrgNo.ToString("x08"));

                        stringBuilder.Append("order by 1");
                    }
                    else
                    {
                        if (sGrgNo != 0)
                            stringBuilder.AppendFormat("where grgno <= 0x{0} ", sGrgNo.ToString("x08"));
                        stringBuilder.Append("order by 1 desc");
                    }

                    IDataReader reader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, stringBuilder.ToString());
                    while (reader.Read())
                        arrayList.Add(new Passport((int)reader.GetValue(0), reader.GetValue(1).ToString()));

                    reader.Close();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    connection.Close();
                }

                // Only descending results need reversing, and the count check skips the empty
                // case.
                if (arrayList.Count > 0 && !bAsc)
                {
                    arrayList.Reverse();
                }
            }
            return arrayList;
        }

        /// <summary>
        /// Returns passports for groups whose numbers lie in the inclusive range sGrgNo to eGrgNo,
        /// in ascending order.
        /// </summary>
        public static ArrayList GetRangeOfGRGPassports(int sGrgNo, int eGrgNo)
        {
            ArrayList arrayList = new ArrayList();

            StringBuilder stringBuilder = new StringBuilder();
            using (SqlConnection connection = Connection.GetConnection())
            {
                try
                {
                    stringBuilder.Append("Select grgno, name from globalreadergroup ");
                    stringBuilder.AppendFormat("where grgno between 0x{0} and 0x{1}", sGrgNo.ToString("x08"), eGrgNo.ToString("x08"));
                    stringBuilder.Append("order by 1");

                    IDataReader reader = SqlDataAccess.ExecuteReader(CommandType.Text, stringBuilder.ToString());
                    while (reader.Read())
                        arrayList.Add(new Passport(reader.GetInt32(0), reader.GetValue(1).ToString()));

                    reader.Close();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    connection.Close();
                }
            }

            return arrayList;
        }

        /// <summary>
        /// The rows are ordered by grgno (column 2), so the rows of each group are next to each
        /// other and form one GRG object.
        /// </summary>
        public static ArrayList GetListOfGRGs(int sGrgNo, int howMany)
        {
            ArrayList arrayList = new ArrayList();
            StringBuilder stringBuilder = new StringBuilder();
            using (SqlConnection connection = Connection.GetConnection())
            {
                try
                {
                    // The inner join leaves out groups that have no config rows. Reader and
                    // time-zone names are not loaded and are passed as null.
                    stringBuilder.Append("Select g.Name, g.grgno, s.siteno, s.readerno, s.tzoneno from globalreadergroup g ");
                    stringBuilder.Append(" inner join globalreadergroupcfg s on g.grgno = s.grgno ");

                    // Unlike the other paging methods, this lower bound is always added, even when
                    // sGrgNo is 0.
                    stringBuilder.AppendFormat("where g.grgno >= 0x{0} ", sGrgNo.ToString("x08"));
                    stringBuilder.Append("order by 2");

                    IDataReader reader = SqlDataAccess.ExecuteReader(CommandType.Text, stringBuilder.ToString());
                    int currentGrgId = 0;
                    GRG grg = null;
                    while (reader.Read())
                    {
                        int grgId = reader.GetInt32(1);
                        if (grgId != currentGrgId)
                        {
                            currentGrgId = grgId;
                            if (grg != null)
                            {
                                arrayList.Add(grg);
                                // Cleared so that, after the break, the check after the loop does
                                // not add the same group a second time.
                                grg = null;
                                // howMany counts finished groups. With howMany 2 and groups 3, 5,
                                // 9, group 3 leaves 1, group 5 leaves 0, and the loop stops before
                                // 9. With howMany 0, the count goes below zero and never stops the
                                // loop, so all groups are returned.
                                howMany--;
                                if (howMany == 0)
                                    break;
                            }
                            grg = new GRG(grgId, reader.GetValue(0).ToString());
                        }
                        grg.AddAccess(new CardReaderAndTimezone(reader.GetInt16(2), reader.GetByte(3), reader.GetByte(4), null, null));
                    }
                    reader.Close();
                    // Adds the group still open when the rows run out; this is skipped after a
                    // break because grg was cleared.
                    if (grg != null)
                        arrayList.Add(grg);
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    connection.Close();
                }
            }
            return arrayList;
        }

        public static string[] GetListOfAllGRGNames()
        {
            ArrayList arrayList = new ArrayList();
            StringBuilder stringBuilder = new StringBuilder();
            using (SqlConnection connection = Connection.GetConnection())
            {
                try
                {
                    // Returns all group names in ascending order; errors are rethrown.
                    stringBuilder.Append("Select Name from globalreadergroup order by 1");
                    IDataReader readerAsIdataReader = SqlDataAccess.ExecuteReader(CommandType.Text, stringBuilder.ToString());
                    while (readerAsIdataReader.Read())
                        arrayList.Add(readerAsIdataReader.GetValue(0).ToString());
                    readerAsIdataReader.Close();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    connection.Close();
                }
            }
            return (string[])arrayList.ToArray(typeof(string));
        }

        /// <summary>
        /// Returns null, not an empty list, when the page has no IDs. The page's IDs come back
        /// ascending from sGrgNo, so the range between the first and last covers the same groups.
        /// One joined range query then loads them with their access entries.
        /// </summary>
        public static ArrayList GetGRGs(int sGrgNo, int howMany)
        {
            ArrayList grgIds = GlobalReaderGroup.GetListOfGRGIds(sGrgNo, howMany);
            if (grgIds == null || grgIds.Count == 0)
                return null;
            int minGrgNo = (int)grgIds[0];
            int maxGrgNo = (int)grgIds[grgIds.Count - 1];
            grgIds = null;
            return GlobalReaderGroup.GetRangeOfGRGsByIds(minGrgNo, maxGrgNo);
        }

        /// <summary>
        /// Builds one GRG per group number in the inclusive range, with empty group names. The left
        /// outer joins keep groups that have no config rows: their row has a NULL siteno and yields
        /// a GRG with no access entries.
        /// </summary>
        public static ArrayList GetRangeOfGRGsByIds(int sGrgNo, int eGrgNo)
        {
            ArrayList arrayList = new ArrayList();
            StringBuilder stringBuilder = new StringBuilder();
            using (SqlConnection connection = Connection.GetConnection())
            {
                try
                {
                    stringBuilder.Append(" Select g.grgno, cfg.siteno, cfg.readerno, cfg.tzoneno, s.readername, t.groupname FROM ");
                    stringBuilder.Append(" globalreadergroup g LEFT OUTER JOIN globalreadergroupcfg cfg on g.grgno = cfg.grgno ");
                    stringBuilder.Append(" LEFT OUTER JOIN site_reader s on cfg.siteno=s.siteno and cfg.readerno=s.readerno ");
                    stringBuilder.Append(" LEFT OUTER JOIN tzonegroup t on cfg.tzoneno=t.groupno ");
                    stringBuilder.AppendFormat(" WHERE g.grgno between 0x{0} and 0x{1}", sGrgNo.ToString("x08"), eGrgNo.ToString("x08"));
                    stringBuilder.Append(" order by 1");
                    IDataReader readerAsIdataReader = SqlDataAccess.ExecuteReader(CommandType.Text, stringBuilder.ToString());
                    // currentGrgId starting at 0 means a group with ID 0 would reach AddAccess on a null
                    // grg. That NullReferenceException is swallowed by the inner catch.
                    int currentGrgId = 0;
                    GRG grg = null;
                    while (readerAsIdataReader.Read())
                    {
                        int grgId = readerAsIdataReader.GetInt32(0);
                        if (grgId != currentGrgId)
                        {
                            currentGrgId = grgId;
                            if (grg != null)
                                arrayList.Add(grg);
                            grg = new GRG(grgId, "");
                        }
                        try
                        {
                            // Rows without a config entry add nothing. A row whose entry cannot be
                            // built is dropped while the loop goes on.
                            if (!readerAsIdataReader.IsDBNull(1))
                                grg.AddAccess(new CardReaderAndTimezone(readerAsIdataReader.GetInt16(1), readerAsIdataReader.GetByte(2), readerAsIdataReader.GetByte(3), readerAsIdataReader.GetValue(4).ToString(), readerAsIdataReader.GetValue(5).ToString()));
                        }
                        catch
                        {
                        }
                    }
                    // Adds the last group, which no later change of number closes.
                    if (grg != null)
                        arrayList.Add(grg);
                    readerAsIdataReader.Close();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    connection.Close();
                }
            }
            return arrayList;
        }

        /// <summary>
        /// Returns the group count and sets minID and maxID. When the table is empty it sets both
        /// to 0 instead, since MIN and MAX are then NULL and GetInt32 would throw. The aggregate
        /// always yields one row. No connection is opened here, and errors reach the caller.
        /// </summary>
        public static int GetRangeOfGRGIDs(ref int minID, ref int maxID)
        {
            int count = 0;
            string cmdText = "select MIN(GrgNo),MAX(GrgNo),COUNT(grgno) from GlobalReaderGroup";
            IDataReader readerAsIdataReader = SqlDataAccess.ExecuteReader(CommandType.Text, cmdText);
            if (readerAsIdataReader.Read())
            {
                count = readerAsIdataReader.GetInt32(2);
                if (count == 0)
                {
                    minID = maxID = 0;
                }
                else
                {
                    minID = readerAsIdataReader.GetInt32(0);
                    maxID = readerAsIdataReader.GetInt32(1);
                }
            }
            readerAsIdataReader.Close();
            return count;
        }

        /// <summary>
        /// Returns IDs in ascending order from sGrgNo (0 for no bound), at most howMany of them (0
        /// for all), boxed as int. GetGRGs uses the first and last as its range.
        /// </summary>
        public static ArrayList GetListOfGRGIds(int sGrgNo, int howMany)
        {
            ArrayList arrayList = new ArrayList();
            StringBuilder stringBuilder = new StringBuilder();
            using (SqlConnection connection = Connection.GetConnection())
            {
                try
                {
                    if (howMany != 0)
                        stringBuilder.AppendFormat("Select top {0} grgno from globalreadergroup ", howMany.ToString());
                    else
                        stringBuilder.Append("Select grgno from globalreadergroup ");

                    if (sGrgNo != 0)
                        stringBuilder.AppendFormat("where grgno >= 0x{0} ", sGrgNo.ToString("x08"));

                    stringBuilder.Append("order by 1");

                    IDataReader reader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, stringBuilder.ToString());
                    while (reader.Read())
                        arrayList.Add(reader.GetInt32(0));

                    reader.Close();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    connection.Close();
                }
            }

            return arrayList;
        }
    }
}
