using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Common.DBConstant;
using TelmeVan.Data.SqlClient;
using AppContext = TelmeVan.AppContext;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The look-ups of the system database that the access screens fill their lists and licence
    /// counts from: stored procedures read into a DataSet or DataTable, counts read as numbers.
    /// What the access layer already holds is handed on to AccessCommonLookup.
    /// </summary>
    public static class Lookup
    {
        /// <summary>The namespace id of an ENGAGE lock node.</summary>
        public const short NAMESPACE_ENGAGELOCK = NameSpaceIdEnum.NdeLock;

        /// <summary>The namespace id of an ENGAGE exit device (RMRU) node.</summary>
        public const short NAMESPACE_ENGAGERMRULOCK = NameSpaceIdEnum.RmruLock;

        /// <summary>The @Mode values of ID_AvailablePointRead: 0 inputs, 1 outputs, 2 readers.</summary>
        public static class IoBoardType
        {
            public const int ACR = 2;
        }

        public static int ReadMaxCount(string key)
        {
            return AccessCommonLookup.ReadMaxCount(key);
        }

        /// <summary>The next free bigint id of a table's id column; -1 when none can be read.</summary>
        public static long FindNextBigIntDatabaseId(string tableName, string columnName)
        {
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var command = new SqlCommand(string.Format("SELECT ISNULL(MAX([{0}]), 0) + 1 FROM [{1}]", columnName, tableName), connection))
            {
                connection.Open();
                return SqlParamHelper.GetLong(command.ExecuteScalar() ?? DBNull.Value);
            }
        }

        /// <summary>
        /// The points of a panel still free (mode 0 inputs, 1 outputs, 2 readers), with the point
        /// currentId keeps listed; the three flags add the PIM, gateway and Aperio devices.
        /// </summary>
        public static DataSet GetAvailablePoints(int scpId, int mode, int currentId, bool includePim = false, bool includeGateway = false, bool includeAperio = false)
        {
            return GetDataSet(__InputPoint.SPReadAvailablePoints,
                new LookupParameter(__InputPoint.SPParamSCPID, SqlDbType.SmallInt, scpId),
                new LookupParameter(__InputPoint.SPParamMode, SqlDbType.SmallInt, mode),
                new LookupParameter(__InputPoint.SPParamCurID, SqlDbType.SmallInt, currentId),
                new LookupParameter(__InputPoint.SPParamIncludePim, SqlDbType.Bit, includePim),
                new LookupParameter(__InputPoint.SPParamIncludeGateway, SqlDbType.Bit, includeGateway),
                new LookupParameter(__InputPoint.SPParamIncludeAperio, SqlDbType.Bit, includeAperio));
        }

        /// <summary>
        /// The available inputs without the ones of the panel's onboard reader port (the inputs of
        /// its first I/O board, index 0), which a downstream port takes over.
        /// </summary>
        public static DataSet RemoveOnboardReaderPort(SCP scp, DataSet inputs)
        {
            if (inputs.Tables.Count == 0 || !inputs.Tables[0].Columns.Contains(__InputPoint.ColumnSIOID))
                return inputs;
            var onboardIds = new HashSet<int>();
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var command = new SqlCommand("SELECT SIO_ID FROM SIO WHERE SCP_ID = @SCP_ID AND Mercury_SIO_Index = 0", connection))
            {
                command.Parameters.Add(new LookupParameter(__SIO.SPParamSCPID, SqlDbType.SmallInt, scp.SCP_ID).Parameter);
                connection.Open();
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        onboardIds.Add(SqlParamHelper.GetInt(reader[__SIO.ColumnSIOID]));
            }
            foreach (DataRow row in inputs.Tables[0].Select())
            {
                if (row[__InputPoint.ColumnSIOID] != DBNull.Value && onboardIds.Contains(Convert.ToInt32(row[__InputPoint.ColumnSIOID])))
                    row.Delete();
            }
            inputs.AcceptChanges();
            return inputs;
        }

        public static DataSet GetPanelAcrs(int scpId)
        {
            return GetDataSet(__AccessControlReader.SPLookupACR, new LookupParameter(__AccessControlReader.SPParamSCPID, SqlDbType.SmallInt, scpId));
        }

        /// <summary>The card formats of a panel (rows SCP_ID, DB_ID, Mercury_Index) of a format function.</summary>
        public static DataSet GetCardFormats(int scpId, int functionId)
        {
            return GetDataSet(__CardFormat.SPLookupCardFormat,
                new LookupParameter(__SCPCardFormat.SPParamSCPID, SqlDbType.SmallInt, scpId),
                new LookupParameter(__CardFormat.SPParamFunctionID, SqlDbType.SmallInt, functionId));
        }

        public static DataSet GetElevatorFloors(int acrId)
        {
            return GetDataSet(__ElevatorFloors.SPLookupElevatorFloors, new LookupParameter(__ElevatorFloors.SPParamAcrId, SqlDbType.SmallInt, acrId));
        }

        /// <summary>Rows of a look-up procedure that takes the panel (@SCP_ID).</summary>
        public static DataSet GetScpAssigned(int scpId, string storedProcedure)
        {
            return GetDataSet(storedProcedure, new LookupParameter("@SCP_ID", SqlDbType.SmallInt, scpId));
        }

        /// <summary>The panels of a site (SCP_ID, Name); -1 for all sites.</summary>
        public static DataSet GetSitePanels(int siteId = -1)
        {
            return GetDataSet(__SCP.SPLookupSCP, new LookupParameter(__SCP.SPParamSiteID, SqlDbType.SmallInt, siteId));
        }

        public static DataTable GetSites()
        {
            return GetDataTable(__Site.SPLookupSite);
        }

        public static DataSet GetAccessAreas()
        {
            return GetLookUp("ID_AccessAreaLookup");
        }

        /// <summary>The panels (SCP_ID, Name) that hold the access area.</summary>
        public static DataSet GetPanelsAssociatedWithArea(int accessAreaId)
        {
            return GetDataSet(__SCPAccessArea.SPLookupPanelsAssociatedWithArea, new LookupParameter(__SCPAccessArea.SPParamAccessAreaId, SqlDbType.SmallInt, accessAreaId));
        }

        /// <summary>The node types (NameSpace_ID, TypeName) of ID_NameSpaceRead; -1 for all.</summary>
        public static DataSet ReadNameSpace(int nameSpaceId, bool filterable, bool dragDrop)
        {
            return GetDataSet(__NameSpace.SPReadNameSpace,
                new LookupParameter(__NameSpace.SPParamNameSpaceID, SqlDbType.SmallInt, nameSpaceId),
                new LookupParameter(__NameSpace.SPParamFilterable, SqlDbType.Bit, filterable),
                new LookupParameter(__NameSpace.SPParamDragDrop, SqlDbType.Bit, dragDrop));
        }

        public static DataSet GetLookUp(string storedProcedure)
        {
            return GetDataSet(storedProcedure);
        }

        public static DataTable GetDataTableLookup(string storedProcedure)
        {
            return GetDataTable(storedProcedure);
        }

        public static DataTable GetDataTableLookup(string storedProcedure, string parameterName, object value)
        {
            return GetDataTable(storedProcedure, new LookupParameter(parameterName, SqlDbType.SmallInt, value));
        }

        public static DataTable GetDataTableLookup(string storedProcedure, IList<LookupParameter> parameters)
        {
            var array = new LookupParameter[parameters.Count];
            parameters.CopyTo(array, 0);
            return GetDataTable(storedProcedure, array);
        }

        /// <summary>The readers (doors) of the system, through ID_ACRCount.</summary>
        public static int GetTotalAcrCount()
        {
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var command = new SqlCommand("ID_ACRCount", connection) { CommandType = CommandType.StoredProcedure })
            {
                var count = command.Parameters.Add("@Count", SqlDbType.SmallInt);
                count.Direction = ParameterDirection.Output;
                connection.Open();
                command.ExecuteNonQuery();
                return SqlParamHelper.GetInt(count.Value);
            }
        }

        public static int GetTotalSchlageDoorCount()
        {
            return CountDoorsOnIoBoards((short)SIOType.SchlageHardwire, (short)SIOType.SchlageDLHardwire);
        }

        public static int GetTotalGatewayDoorCount()
        {
            return CountDoorsOnIoBoards((short)SIOType.NDELock);
        }

        public static int GetTotalAperioDoorCount()
        {
            return CountDoorsOnIoBoards((short)SIOType.AperioLock);
        }

        public static int GetNdeLockCount()
        {
            return CountNodes(NAMESPACE_ENGAGELOCK);
        }

        public static int GetRmruLockCount()
        {
            return CountNodes(NAMESPACE_ENGAGERMRULOCK);
        }

        /// <summary>The server cabinets (racks) of the system.</summary>
        public static int GetServerCabinetCount()
        {
            return CountNodes(NameSpaceIdEnum.Cabinet);
        }

        private static int CountNodes(short nameSpaceId)
        {
            return ExecuteCount("SELECT COUNT(*) FROM Node WHERE NameSpace_ID = @NameSpace_ID",
                new LookupParameter("@NameSpace_ID", SqlDbType.SmallInt, nameSpaceId));
        }

        /// <summary>The readers (doors) whose reader sits on an I/O board of the given types.</summary>
        private static int CountDoorsOnIoBoards(short sioTypeId, short otherSioTypeId = -1)
        {
            return Premisys.AccessControlReader.AcrToSioTypeList().Values.Count(t => t == sioTypeId || t == otherSioTypeId);
        }

        private static int ExecuteCount(string sql, params LookupParameter[] parameters)
        {
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var command = new SqlCommand(sql, connection))
            {
                foreach (var parameter in parameters)
                    command.Parameters.Add(parameter.Parameter);
                connection.Open();
                return Convert.ToInt32(command.ExecuteScalar());
            }
        }

        private static DataSet GetDataSet(string storedProcedure, params LookupParameter[] parameters)
        {
            var result = new DataSet();
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var command = new SqlCommand(storedProcedure, connection) { CommandType = CommandType.StoredProcedure })
            using (var adapter = new SqlDataAdapter(command))
            {
                foreach (var parameter in parameters)
                    command.Parameters.Add(parameter.Parameter);
                adapter.Fill(result);
            }
            return result;
        }

        private static DataTable GetDataTable(string storedProcedure, params LookupParameter[] parameters)
        {
            var result = GetDataSet(storedProcedure, parameters);
            return result.Tables.Count > 0 ? result.Tables[0] : new DataTable();
        }
    }
}
