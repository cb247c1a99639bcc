using System;
using System.Data;
using System.Data.SqlClient;

// Enums, flags and look-ups of the access layer that its files read and no file holds, written
// from their callers. Values that the SCP protocol fixes follow the enums of ScpEnums.cs and
// MercConstants.cs.
namespace TelmeVan.Access.Common
{
    /// <summary>The state of a controller's primary or alternate communication path (TypeSysComm).</summary>
    public enum ControllerCommStates
    {
        Offline = 0,
        Online = 1
    }

    /// <summary>The communication device a controller is reached over; devOffLine when none.</summary>
    public enum MercurySCPCommDevice
    {
        devOffLine = 0,
        devPrimary = 1,
        devAlternate = 2
    }

    /// <summary>The configuration commands sent as MercuryCfgCmnd numbers by the access area, elevator and procedure builders.</summary>
    public enum MercuryConfigCommand : short
    {
        SetActionConfiguration = MercuryCfgCmnd.MercuryCmdProcedure,
        AccessAreaConfig = MercuryCfgCmnd.MercuryCmdArea,
        ElevatorAccessLevelSpec = MercuryCfgCmnd.MercuryCmdElAlvlSpc,
        ElevatorAccessLevelConfig = MercuryCfgCmnd.MercuryCmdElAlvl
    }

    /// <summary>Addressing modes of a network I/O board; dynamic for a WiQ gateway.</summary>
    public enum WiQMode : short
    {
        WiQstatic = 0,
        WiQdynamic = 1
    }

    /// <summary>A transaction step's source: the SCP transaction source of a reader.</summary>
    public enum TransactionStep_SourceTypes
    {
        Reader = MercurySCPTransSrcType.tranSrcACR
    }

    /// <summary>A transaction step's type: access granted is the card transaction type the granted codes belong to.</summary>
    public enum TransactionStep_TransactionTypes
    {
        Access_Granted = MercurySCPTransType.tranTypeCardFull
    }

    /// <summary>The transaction code of a time-and-attendance entry among the access granted codes.</summary>
    public enum TransactionCode
    {
        Time_And_Attendance_Entry = 7
    }

    /// <summary>Look-ups of the system database that the hardware collections use.</summary>
    public static class AccessCommonLookup
    {
        /// <summary>The maximum count of a kind of record the controllers hold (e.g. "CFMT").</summary>
        public static int ReadMaxCount(string key)
        {
            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var cmd = new SqlCommand("ID_MaxCountRead", conn) { CommandType = CommandType.StoredProcedure })
            {
                cmd.Parameters.Add("@Name", SqlDbType.VarChar, 50).Value = key;
                conn.Open();
                return Convert.ToInt32(cmd.ExecuteScalar());
            }
        }

        /// <summary>The next free smallint id of a table's id column.</summary>
        public static int FindNextSmallintDatabaseID(string tableName, string columnName)
        {
            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var cmd = new SqlCommand(string.Format("SELECT ISNULL(MAX([{0}]), 0) + 1 FROM [{1}]", columnName, tableName), conn))
            {
                conn.Open();
                return Convert.ToInt32(cmd.ExecuteScalar());
            }
        }

        /// <summary>The keys in use in a table, as a DataSet of one column "n".</summary>
        public static DataSet GetUsedKeys(string table, string key)
        {
            var result = new DataSet();
            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var adapter = new SqlDataAdapter(string.Format("SELECT [{0}] AS n FROM [{1}]", key, table), conn))
                adapter.Fill(result);
            return result;
        }
    }
}

namespace TelmeVan.Access.Common
{
    public static class ThrowExtensions
    {
        public static void ThrowIfOutOfRange(int value, string name, int minimum, int maximum)
        {
            if (value < minimum || value > maximum)
                throw new ArgumentOutOfRangeException(name, value, string.Format("{0} must be between {1} and {2}.", name, minimum, maximum));
        }
    }
}
