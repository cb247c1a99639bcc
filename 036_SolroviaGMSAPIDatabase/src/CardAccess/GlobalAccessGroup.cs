/*
 * Looks up global access groups (GAG) in GlobalAccessGroup and their links to global reader groups
 * through GlobalAccessGroupCfg. GetGAG combines the name lookup with GetGRGPassportsByGagId into
 * one object. GetAllGAGsCfg folds the sorted config rows into one GAG per group number. The single
 * lookups and the two name/passport lists swallow errors, while the empty-group and config queries
 * rethrow them.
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
    public sealed class GlobalAccessGroup
    {
        private GlobalAccessGroup()
        {
        }

        /// <summary>
        /// Returns "" when no row matches or on any error, including a NULL Name, which GetString
        /// rejects.
        /// </summary>
        public static string GetGAGNameById(int gagno)
        {
            string gAGNameById = "";
            try
            {
                IDataReader readerAsIdataReader = SqlDataAccess.ExecuteReader(CommandType.Text, "select Name from GlobalAccessGroup where gagno=" + gagno.ToString());
                if (readerAsIdataReader.Read())
                    gAGNameById = readerAsIdataReader.GetString(0);
                readerAsIdataReader.Close();
            }
            catch
            {
            }
            finally
            {
            }
            return gAGNameById;
        }

        /// <summary>
        /// Returns 0 when nothing matches or on any error. A null or non-int scalar makes the cast
        /// throw, and a null gag_name throws at Replace, both inside the try.
        /// </summary>
        public static int GetGAGIdByName(string gag_name)
        {
            int gagId = 0;
            try
            {
                string cmdText = "select gagno from GlobalAccessGroup where name like '" + gag_name.Replace("'", "''") + "'";
                gagId = (int)SqlDataAccess.ExecuteScalar(CommandType.Text, cmdText);
            }
            catch
            {
            }
            finally
            {
            }
            return gagId;
        }

        /// <summary>
        /// Returns null when the group has no name (missing row, NULL or empty Name) or when
        /// loading its reader groups throws; otherwise the GAG carries its GRG passports.
        /// </summary>
        public static GAG GetGAG(int id)
        {
            GAG gag = new GAG(id, "");
            try
            {
                gag.Name = GetGAGNameById(id);
                if (gag.Name == null || gag.Name == string.Empty)
                    gag = null;
                else
                    gag.GrgPassports = GetGRGPassportsByGagId(id);
            }
            catch
            {
                gag = null;
            }
            finally
            {
            }
            return gag;
        }

        /// <summary>
        /// Each linked reader group appears once, ordered by GrgNo. Errors are not caught here.
        /// </summary>
        public static ArrayList GetGRGPassportsByGagId(int gagno)
        {
            ArrayList arrayList = new ArrayList();
            try
            {
                string cmdText = "select distinct g.GrgNo, g.Name from GlobalReaderGroup g inner join globalaccessgroupcfg a on g.grgno=a.grgno where gagno=" + gagno.ToString() + " order by 1";
                IDataReader readerAsIdataReader = SqlDataAccess.ExecuteReader(CommandType.Text, cmdText);
                while (readerAsIdataReader.Read())
                    arrayList.Add(new Passport(readerAsIdataReader.GetInt32(0), readerAsIdataReader.GetValue(1).ToString()));
                readerAsIdataReader.Close();
            }
            finally
            {
            }
            return arrayList;
        }

        public static string[] GetListOfAllGAGNames()
    {

        ArrayList list = new ArrayList();

        using (SqlConnection connection = Connection.GetConnection())
        {
            try
            {
                IDataReader reader = SqlDataAccess.ExecuteReader(CommandType.Text, "Select name from globalaccessgroup order by 1");

                while (reader.Read())
                    list.Add(reader.GetValue(0).ToString());

                reader.Close();
            }
            catch
            {
            }
            finally
            {
                connection.Close();
            }
        }

      return (string[]) list.ToArray(typeof (string));
    }

    /// <summary>
    /// Pages through groups: howMany 0 means no TOP limit and sGagNo 0 means no lower bound. For
    /// example, (100, 10) returns at most 10 groups with gagno of at least 100, in ascending order.
    /// Errors are swallowed, leaving an empty or partial list.
    /// </summary>
    public static ArrayList GetListOfGAGPassports(int sGagNo, int howMany)
    {
      ArrayList arrayList = new ArrayList();
      StringBuilder stringBuilder = new StringBuilder();

      using (SqlConnection connection = Connection.GetConnection())
      {
        try
        {
            if (howMany != 0)
                stringBuilder.AppendFormat("Select top {0} gagno, name from globalaccessgroup ", howMany.ToString());
            else
                stringBuilder.Append("Select gagno, name from globalAccessGroup ");

            if (sGagNo != 0)
                stringBuilder.AppendFormat("where gagno >= {0} ", sGagNo.ToString());

            stringBuilder.Append("order by 1");

            IDataReader reader = SqlDataAccess.ExecuteReader(CommandType.Text, stringBuilder.ToString());

            while (reader.Read())
                arrayList.Add(new Passport((int)reader.GetValue(0), reader.GetValue(1).ToString()));

            reader.Close();
        }
        catch
        {
        }
        finally
        {
          connection.Close();
        }
      }
      return arrayList;
    }

    /// <summary>
    /// Returns group numbers with no GlobalAccessGroupCfg rows, found through the unmatched left
    /// outer join.
    /// </summary>
    public static ArrayList GetAllEmptyGAGs()
    {
      string cmdText = "select gag.gagNo from GlobalAccessGroup gag left outer join GlobalAccessGroupCfg cfg on gag.GagNo=cfg.GagNo where cfg.GagNo is NULL";
      ArrayList arrayList = new ArrayList();

      using (SqlConnection connection = Connection.GetConnection())
      {
        try
        {
            IDataReader readerAsIdataReader = SqlDataAccess.ExecuteReader(CommandType.Text, cmdText);
            while (readerAsIdataReader.Read())
                arrayList.Add(readerAsIdataReader.GetInt32(0));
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
    /// Builds one GAG per group number with only IDs filled in; the GRGs get empty names.
    /// </summary>
    public static ArrayList GetAllGAGsCfg()
    {
      string cmdText = "select GagNo,GrgNo from GlobalAccessGroupCfg ORDER BY 1,2";
      ArrayList arrayList = new ArrayList();
      using (SqlConnection connection = Connection.GetConnection())
      {
        try
        {
          IDataReader readerAsIdataReader = SqlDataAccess.ExecuteReader(CommandType.Text, cmdText);
          // currentGagNo starts at 0, so a row with GagNo 0 would be added to a null gag and throw.
          int currentGagNo = 0;
          GAG gag = null;
          while (readerAsIdataReader.Read())
          {
            int gagNo = readerAsIdataReader.GetInt32(0);
            // Rows arrive sorted by GagNo, so a change of number closes the previous group. For
            // example, rows (5,1), (5,2), (7,3) give GAG 5 with GRGs 1 and 2, then GAG 7 with GRG
            // 3.
            if (gagNo != currentGagNo)
            {
              currentGagNo = gagNo;
              if (gag != null)
                arrayList.Add(gag);
              gag = new GAG();
              gag.ID = gagNo;
            }
            gag.GrgPassports.Add(new GRG(readerAsIdataReader.GetInt32(1), ""));
          }
          // The last group is never followed by a change of number, so it is added here.
          if (gag != null)
            arrayList.Add(gag);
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
  }
}
