/*
 * Reads floor-access data from SQL Server tables: floors, floor groups, floor access levels (FAL),
 * and FAT entries linked to FALs through FatCfg. Every method is static. Each one gets a
 * connection from Connection.GetConnection, builds SQL text, reads rows through SqlDataAccess and
 * turns them into Passport, FAL, FloorGroupAndTimeZone or plain values. GetFloorsFromFloorGroupId
 * decodes a floor group's four bitmask columns into numbered floors, looking up each floor's name
 * on the same connection. Failure handling differs by method: some rethrow or let exceptions pass,
 * one writes a trace line, and the rest swallow errors and return an empty string, 0 or an empty
 * or partial list.
 */
using Solrovia.GMS_API.AccessControl.FloorAccess;
using Solrovia.GMS_API.Databases.AccessControl;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Text;

namespace Solrovia.GMS_API.Database.CardAccess
{
  public class FloorAccessGroup
  {
    /// <summary>
    /// Finds FAT numbers that have no row in FatCfg, because the left outer join leaves cfg.fatNo
    /// NULL only for unmatched rows. GetAllEmptyFAGs and GetAllEmptyFAGsList both use it.
    /// </summary>
    private static string sql = "select f.fatNo from FAT f left outer join FatCfg cfg on f.fatNo=cfg.fatNo where cfg.fatNo is NULL";

    /// <summary>
    /// Private so the class cannot be instantiated; every member is static.
    /// </summary>
    private FloorAccessGroup()
    {
    }

    /// <summary>
    /// Returns a Passport for every floor whose bit is set in the group's FloorList1 to FloorList4
    /// columns, so one group covers at most 128 floors, numbered 1 to 128. An unknown site/group
    /// pair gives an empty list, and a floor with no FLOOR row gets an empty name. Each set bit
    /// costs one extra query.
    /// </summary>
    public static ArrayList GetFloorsFromFloorGroupId(int siteno, int floorgroup)
    {
        System.Collections.ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
      try
      {
        StringBuilder stringBuilder = new StringBuilder();
        stringBuilder.AppendFormat("SELECT FloorList1, FloorList2, FloorList3, FloorList4 FROM FLOORGROUP WHERE SiteNo={0} AND GroupNo={1}", siteno, floorgroup);
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, stringBuilder.ToString());
        if (sqlDataReader.Read())
        {
          uint[] floorMasks = new uint[4];
          // The int is reinterpreted as unsigned so bit 31 survives: a stored -2147483648 becomes
          // 0x80000000, which marks floor 32 in FloorList1.
          for (int index = 0; index < 4; ++index)
            floorMasks[index] = (uint) sqlDataReader.GetInt32(index);
          // Closed before the loop because each floor-name query below opens another reader on
          // this same connection, and a SqlConnection allows only one open reader at a time unless
          // MARS is enabled.
          sqlDataReader.Close();
          for (int maskIndex = 0; maskIndex < 4; ++maskIndex)
          {
            for (int bitIndex = 0; bitIndex < 32; ++bitIndex)
            {
              // Widening through ulong keeps the value zero-extended, and 1L makes the shift
              // 64-bit, so testing bit 31 never deals with a negative int.
              if (((long) (ulong) floorMasks[maskIndex] & 1L << bitIndex) != 0L)
              {
                // Bit bitIndex of mask maskIndex stands for floor maskIndex*32+bitIndex+1. For example, bit
                // 0 of FloorList2 is floor 33.
                int floorno = maskIndex * 32 + bitIndex + 1;
                string floorName = string.Empty;
                StringBuilder floorNameQuery = new StringBuilder();
                floorNameQuery.AppendFormat("SELECT NAME FROM FLOOR WHERE SiteNo = {0} AND FloorNo = {1}", siteno, floorno);
                sqlDataReader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, floorNameQuery.ToString());
                if (sqlDataReader.Read())
                  floorName = sqlDataReader.GetString(0);
                // Closed inside the loop for the same reason: the next set bit opens another
                // reader on this connection.
                sqlDataReader.Close();
                arrayList.Add(new Passport(floorno, floorName));
              }
            }
          }
          return arrayList;
        }
        // Reached when no FLOORGROUP row matches, so the list is returned empty.
        sqlDataReader.Close();
        return arrayList;
      }
      catch (Exception ex)
      {
        // Passes the error to the caller; the finally block still closes the connection.
        throw ex;
      }
      finally
      {
        connection.Close();
      }
    }
  }

  /// <summary>
  /// Returns the FAL's Name, or an empty string when no row matches or the query fails, since every
  /// exception is swallowed. If ExecuteScalar hands back DBNull for a NULL Name, its ToString is
  /// empty as well.
  /// </summary>
  public static string GetFalNameById(short siteno, int falid)
  {
    string name = string.Empty;
    StringBuilder stringBuilder = new StringBuilder();
    stringBuilder.AppendFormat("select Name from flooraccesslevel where siteno={0} and falno={1}", siteno, falid);
    try
    {
      object scalar = SqlDataAccess.ExecuteScalar(CommandType.Text, stringBuilder.ToString());
      if (scalar != null)
        name = scalar.ToString();
    }
    catch
    {
    }
    return name;
  }

  /// <summary>
  /// Lists each floor-group and time-zone-group pair configured for one FAL. The left outer joins
  /// keep a configured pair even when its group row is missing; the missing name then reads as
  /// DBNull and becomes an empty string. The floor group is matched on siteno and group number, the
  /// time-zone group on group number only. Numbers go through int.Parse of the text value, so any
  /// integer column width is accepted.
  /// </summary>
  public static FloorGroupAndTimeZone[] GetFloorAccessByFalId(short siteno, int fal_id)
  {
    StringBuilder stringBuilder = new StringBuilder();
    ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
      try
      {
        stringBuilder.Append("select g.floorgroup, g.tzonegroup, f.groupname, t.groupname  from ");
        stringBuilder.Append("flooraccesslevelcfg g left outer join floorgroup f ");
        stringBuilder.Append("on g.floorgroup = f.groupno and g.siteno = f.siteno ");
        stringBuilder.Append("left outer join tzonegroup t on g.tzonegroup = t.groupno ");
        stringBuilder.AppendFormat("where g.siteno = {0} and falno={1}", siteno, fal_id);
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, stringBuilder.ToString());
        while (sqlDataReader.Read())
          arrayList.Add(new FloorGroupAndTimeZone(new SiteEntityPassport(siteno, int.Parse(sqlDataReader.GetValue(0).ToString()), sqlDataReader.GetValue(2).ToString()), new Passport(int.Parse(sqlDataReader.GetValue(1).ToString()), sqlDataReader.GetValue(3).ToString())));
        sqlDataReader.Close();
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
    return (FloorGroupAndTimeZone[]) arrayList.ToArray(typeof (FloorGroupAndTimeZone));
  }

  /// <summary>
  /// Returns FAL objects for one site. Exceptions are only traced, so a failure returns whatever
  /// rows were read before it, possibly none.
  /// </summary>
  public static ArrayList GetListOfFalPassportsBySiteID(short siteID)
  {
    StringBuilder stringBuilder = new StringBuilder();
    ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
      try
      {
        stringBuilder.Append("select falno, Name from flooraccesslevel");
        stringBuilder.AppendFormat(" where siteno={0}", siteID);
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, stringBuilder.ToString());
        while (sqlDataReader.Read())
          arrayList.Add(new FAL(siteID, int.Parse(sqlDataReader.GetValue(0).ToString()), sqlDataReader.GetValue(1).ToString()));
        sqlDataReader.Close();
      }
      catch (Exception ex)
      {
        Trace.WriteLine("Exception in GetListOfFalPassportsBySiteID: " + ex.ToString());
      }
      finally
      {
        connection.Close();
      }
    }
    return arrayList;
  }

  /// <summary>
  /// Returns the distinct site numbers that have at least one FAL, ascending and boxed as short;
  /// GetInt16 needs a smallint column. There is no catch, so errors reach the caller after the
  /// connection is closed.
  /// </summary>
  public static ArrayList GetListOfAllSiteIds()
  {
    ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
      try
      {
        string sqlString = "select distinct siteno from flooraccesslevel order by 1";
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, sqlString);
        while (sqlDataReader.Read())
          arrayList.Add(sqlDataReader.GetInt16(0));
        sqlDataReader.Close();
      }
      finally
      {
        connection.Close();
      }
    }
    return arrayList;
  }

  /// <summary>
  /// Follows the same pattern as GetFalNameById against the fat table: an empty string on no match,
  /// a NULL name or any error.
  /// </summary>
  public static string GetFagNameById(int fagid)
  {
    string name = string.Empty;
    StringBuilder stringBuilder = new StringBuilder();
    stringBuilder.AppendFormat("select Name from fat where fatno={0}", fagid);
    try
    {
      object scalar = SqlDataAccess.ExecuteScalar(CommandType.Text, stringBuilder.ToString());
      if (scalar != null)
        name = scalar.ToString();
    }
    catch
    {
    }
    return name;
  }

  /// <summary>
  /// The name is matched with LIKE after single quotes are doubled, so % and _ in the name still
  /// act as wildcards. If the scalar result is null or not an int, the cast throws and the
  /// swallowed exception leaves 0.
  /// </summary>
  public static int GetFagIdByName(string fagName)
  {
    int fagId = 0;
    StringBuilder stringBuilder = new StringBuilder();
    stringBuilder.AppendFormat("select FatNo from fat where Name like '{0}'", (fagName ?? string.Empty).Replace("'", "''"));
    try
    {
      fagId = (int) SqlDataAccess.ExecuteScalar(CommandType.Text, stringBuilder.ToString());
    }
    catch
    {
    }
    return fagId;
  }

  /// <summary>
  /// Errors are swallowed, so the result can be empty or partial.
  /// </summary>
  public static string[] GetListOfAllFagNames()
  {
    ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
      try
      {
        string sqlString = "Select name from FAT order by 1";
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(CommandType.Text, sqlString.ToString());
        while (sqlDataReader.Read())
          arrayList.Add(sqlDataReader.GetValue(0).ToString());
        sqlDataReader.Close();
      }
      catch
      {
      }
      finally
      {
        connection.Close();
      }
    }
    return (string[]) arrayList.ToArray(typeof (string));
  }

  /// <summary>
  /// Each row is parsed on its own. A value above 65535, such as 70000, is skipped with one trace
  /// line; a value that uint.Parse rejects, such as a negative number, is skipped with another; the
  /// remaining IDs are still returned.
  /// </summary>
  public static ushort[] GetListOfAllFagIDs()
  {
    ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
      try
      {
        string sqlString = "Select FatNo from FAT order by 1";
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(CommandType.Text, sqlString.ToString());
        while (sqlDataReader.Read())
        {
          try
          {
            uint fagNo = uint.Parse(sqlDataReader.GetValue(0).ToString());
            if (fagNo > ushort.MaxValue)
            {
              Trace.WriteLine("a FagNo is greater then UInt16.Max");
            }
            else
            {
              arrayList.Add((ushort) fagNo);
            }
          }
          catch
          {
            Trace.WriteLine("failed parsing FatNo");
          }
        }
        sqlDataReader.Close();
      }
      catch
      {
      }
      finally
      {
        connection.Close();
      }
    }
    return (ushort[]) arrayList.ToArray(typeof (ushort));
  }

  /// <summary>
  /// Finds every FAL linked to a FAT through fatcfg, ordered by site. The f.* columns are read by
  /// position as site number, FAL number and name, so this depends on the column order of
  /// flooraccesslevel, and short.Parse fails for values outside the short range. Nothing is caught
  /// here; the using block still disposes the connection.
  /// </summary>
  public static SiteEntityPassport[] GetFalPassportsByFagID(int fagid)
  {
    StringBuilder stringBuilder = new StringBuilder();
    ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
      stringBuilder.Append("select f.* from flooraccesslevel f inner join fatcfg g ");
      stringBuilder.Append("on f.siteno = g.siteno and f.falno=g.falno ");
      stringBuilder.AppendFormat("where g.fatno={0} order by f.siteno", fagid);
      SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, stringBuilder.ToString());
      while (sqlDataReader.Read())
        arrayList.Add(new FAL(short.Parse(sqlDataReader.GetValue(0).ToString()), short.Parse(sqlDataReader.GetValue(1).ToString()), sqlDataReader.GetValue(2).ToString()));
      sqlDataReader.Close();
    }
    // ToArray with SiteEntityPassport needs every FAL in the list to be assignable to that type,
    // otherwise it throws InvalidCastException.
    return (SiteEntityPassport[]) arrayList.ToArray(typeof (SiteEntityPassport));
  }

  /// <summary>
  /// Works like GetFalPassportsByFagID, but the FAT is chosen by a LIKE match on its name. A
  /// pattern that matches several FATs returns the FALs of all of them, with no ORDER BY.
  /// </summary>
  public static SiteEntityPassport[] GetFalPassportsByFagName(string fagName)
  {
    StringBuilder stringBuilder = new StringBuilder();
    ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
    stringBuilder.Append("select f.* from flooraccesslevel f inner join fatcfg g ");
    stringBuilder.Append("on f.siteno = g.siteno and f.falno=g.falno ");
    stringBuilder.Append("inner join fat t on t.fatno = g.fatno ");
    stringBuilder.AppendFormat("where t.Name like '{0}'", (fagName ?? string.Empty).Replace("'", "''"));
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(connection, CommandType.Text, stringBuilder.ToString());
        while (sqlDataReader.Read())
            arrayList.Add(new FAL(short.Parse(sqlDataReader.GetValue(0).ToString()), short.Parse(sqlDataReader.GetValue(1).ToString()), sqlDataReader.GetValue(2).ToString()));
            sqlDataReader.Close();
        }
    return (SiteEntityPassport[]) arrayList.ToArray(typeof (SiteEntityPassport));
  }

  /// <summary>
  /// Returns FAT numbers with no FatCfg rows as boxed ints; GetInt32 needs an int fatNo column.
  /// Errors are rethrown.
  /// </summary>
  public static ArrayList GetAllEmptyFAGs()
  {
    ArrayList arrayList = new ArrayList();
    using (SqlConnection connection = Connection.GetConnection())
    {
      try
      {
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(CommandType.Text, sql);

        while (sqlDataReader.Read())
          arrayList.Add(sqlDataReader.GetInt32(0));

        sqlDataReader.Close();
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
  /// Runs the same query with the same error handling as GetAllEmptyFAGs, but returns a
  /// List&lt;int&gt;.
  /// </summary>
  public static List<int> GetAllEmptyFAGsList()
  {
    List<int> list = new List<int>();
    using (SqlConnection connection = Connection.GetConnection())
    {
      try
      {
        SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(CommandType.Text, sql);
        while (sqlDataReader.Read())
          list.Add(sqlDataReader.GetInt32(0));
        sqlDataReader.Close();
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
    return list;
  }
  }
}
