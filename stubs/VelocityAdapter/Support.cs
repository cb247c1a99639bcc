// Stand-in for the SQL session, permission and feature types of the outside Velocity client SDK
// (ISQLConnect, SqlSupport, IComponent, ComponentSupport, MultiAcess) and its enums. The enum values
// are this stand-in's own, but for the door-group component, which DoorGroup.cs names as 21;
// V31 and GES3100 are one version (3.1), as the reader-group messages say.
using System;
using System.Data.SqlClient;
using System.Threading;

namespace VelocityAdapter
{
    public enum VelocityVersion { v721, v722, v7_4, v7_5, eVersion57, eVersion58, V31, GES3100 = V31 }

    public enum ObjectTypes { DoorGroupBrowserColumn = 1, DoorGroup = 2, D_DoorGroup = 3, MasterDoorGroup = 4 }

    public enum ComponentTypes { eComponentDoorGroup = 21, eComponentMasterDoorGroup = 22, CompTypeMasterDoorGroup = 22, MasterDoorGroup = 22 }

    /// <summary>One pooled SQL session: its connection, whether a caller holds it, and when it was last used.</summary>
    public interface ISQLConnect
    {
        SqlConnection Connection { get; }
        bool Used { get; set; }
        DateTime LastAccessed { get; set; }
        int SessionID { get; }
    }

    public static class SqlSupport
    {
        private static int _LastSessionID;

        public static ISQLConnect GetSqlConnection(bool bUsed, SqlConnection sqlConnection)
        {
            return new SQLConnect(sqlConnection, bUsed, Interlocked.Increment(ref _LastSessionID));
        }

        private class SQLConnect : ISQLConnect
        {
            public SQLConnect(SqlConnection sqlConnection, bool bUsed, int iSessionID)
            {
                Connection = sqlConnection;
                Used = bUsed;
                SessionID = iSessionID;
                LastAccessed = DateTime.Now;
            }

            public SqlConnection Connection { get; private set; }
            public bool Used { get; set; }
            public DateTime LastAccessed { get; set; }
            public int SessionID { get; private set; }
        }
    }

    /// <summary>What an operator may do with one kind of component.</summary>
    public interface IComponent
    {
        bool CanSave { get; }
        bool CanAddNew { get; }
        bool CanDelete { get; }
    }

    public static class ComponentSupport
    {
        /// <summary>
        /// The SDK reads the operator's rights from the Velocity server, which is not rebuilt here;
        /// this stand-in grants none.
        /// </summary>
        public static IComponent GetComponentPermission(ComponentTypes eType, int iOperatorID, int iWorkstationID, ISQLConnect sqlConnect)
        {
            return new Component();
        }

        private class Component : IComponent
        {
            public bool CanSave { get { return false; } }
            public bool CanAddNew { get { return false; } }
            public bool CanDelete { get { return false; } }
        }
    }

    public static class MultiAcess
    {
        public static bool multiAccessSupport;
    }
}
