using System;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.Common.DBConstant;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Look-ups of the system database that the dialogs fill their lists from: the stored
    /// procedures that 031's DBConstant names, run with the caller's values as parameters.
    /// </summary>
    public static class Lookup
    {
        /// <summary>The rows of a look-up stored procedure that takes no parameter.</summary>
        public static DataTable GetDataTableLookup(string storedProcedure)
        {
            return Fill(storedProcedure).Tables[0];
        }

        /// <summary>The rows of a look-up stored procedure that takes one parameter.</summary>
        public static DataTable GetDataTableLookup(string storedProcedure, string parameterName, object value)
        {
            return Fill(storedProcedure, new SqlParameter(parameterName, value)).Tables[0];
        }

        /// <summary>The sites, as SITE_ID and Name.</summary>
        public static DataTable GetSites()
        {
            return GetDataTableLookup(__Site.SPLookupSite);
        }

        /// <summary>The controllers (panels) of a site, as SCP_ID and Name.</summary>
        public static DataSet GetSitePanels(int siteId)
        {
            return Fill(__SCP.SPLookupSCP, new SqlParameter(__SCP.SPParamSiteID, siteId));
        }

        /// <summary>The readers of a controller, as ACR_ID and Name.</summary>
        public static DataSet GetPanelAcrs(int panelId)
        {
            return Fill(__AccessControlReader.SPLookupACR, new SqlParameter(__AccessControlReader.SPParamSCPID, panelId));
        }

        /// <summary>The rows that a controller's look-up procedure (e.g. ID_ActionAccessAreaLookup) gives for it.</summary>
        public static DataSet GetScpAssigned(int scpId, string storedProcedure)
        {
            return Fill(storedProcedure, new SqlParameter(__SCP.SPParamSCPID, scpId));
        }

        /// <summary>The controllers an access area is downloaded to, as SCP_ID and Name.</summary>
        public static DataSet GetPanelsAssociatedWithArea(int accessAreaId)
        {
            return Fill(__SCPAccessArea.SPLookupPanelsAssociatedWithArea, new SqlParameter(__SCPAccessArea.SPParamAccessAreaId, accessAreaId));
        }

        /// <summary>
        /// The points of a controller of the given mode (0 inputs, 1 outputs, 2 readers) that no
        /// object uses yet, and the point currentId (-1 for none) that the caller's object holds.
        /// </summary>
        public static DataSet GetAvailablePoints(int scpId, int mode, int currentId)
        {
            return GetAvailablePoints(scpId, mode, currentId, false, false, false);
        }

        public static DataSet GetAvailablePoints(int scpId, int mode, int currentId, bool includePim, bool includeGateway, bool includeAperio)
        {
            return Fill(__InputPoint.SPReadAvailablePoints,
                new SqlParameter(__InputPoint.SPParamSCPID, scpId),
                new SqlParameter(__InputPoint.SPParamMode, mode),
                new SqlParameter(__InputPoint.SPParamCurID, currentId),
                new SqlParameter(__InputPoint.SPParamIncludePim, includePim),
                new SqlParameter(__InputPoint.SPParamIncludeGateway, includeGateway),
                new SqlParameter(__InputPoint.SPParamIncludeAperio, includeAperio));
        }

        /// <summary>The maximum count of a kind of record the controllers hold (e.g. "ULVL").</summary>
        public static int ReadMaxCount(string key)
        {
            return AccessCommonLookup.ReadMaxCount(key);
        }

        /// <summary>The next free id of a bigint id column.</summary>
        public static long FindNextBigIntDatabaseId(string tableName, string columnName)
        {
            using (var conn = new SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            using (var cmd = new SqlCommand(string.Format("SELECT ISNULL(MAX([{0}]), 0) + 1 FROM [{1}]", columnName, tableName), conn))
            {
                conn.Open();
                return Convert.ToInt64(cmd.ExecuteScalar());
            }
        }

        private static DataSet Fill(string storedProcedure, params SqlParameter[] parameters)
        {
            var result = new DataSet();
            using (var conn = new SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            using (var adapter = new SqlDataAdapter(storedProcedure, conn))
            {
                adapter.SelectCommand.CommandType = CommandType.StoredProcedure;
                adapter.SelectCommand.Parameters.AddRange(parameters);
                adapter.Fill(result);
            }
            return result;
        }
    }
}
