/*
 * Maps rows of dbo.GlobalGroup through LINQ to SQL and adds static lookups plus a few instance
 * properties that query the system database. Each query opens its own PremisysDataContext or
 * SqlConnection from AppContext.One.Settings.SystemDBConnStr, materializes the results and then
 * disposes the connection. GroupType and GetNamespaceId translate between namespace ids and
 * GlobalGroupType in opposite directions. The typed Enumerate, Read and EnumerateGlobalPoints
 * methods filter on the id that GetNamespaceId produces. Column setters raise change notifications
 * only when a value actually changes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Data.Linq;
using System.Data.SqlClient;
using System.Linq;
using System.Linq.Expressions;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Premisys
{
    [global::System.Data.Linq.Mapping.TableAttribute(Name = "dbo.GlobalGroup")]
    
    public class GlobalGroup
        : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
    {
        #region fields
        /// <summary>
        /// One shared instance with an empty property name is reused for every changing
        /// notification, so a PropertyChanging handler can't tell which column is about to change.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        /// <summary>
        /// Together with _NameSpace_ID and _PointNameSpace_ID, this backs one of the three columns
        /// that the mapping marks as a composite primary key.
        /// </summary>
        private short _GlobalGroup_ID;
        
        private short _NameSpace_ID;
        
        private short _PointNameSpace_ID;
    
        #endregion

        /// <summary>
        /// Hands the row's stored NameSpace_ID to the base class, so GroupType, Children and
        /// IsGlobal all depend on that column value.
        /// </summary>
        public override short NamespaceId
        {
	        get { return NameSpace_ID; }
        }

        public override short Id
        {
            get { return GlobalGroup_ID; }
        }

        /// <summary>
        /// Returns the corresponding GlobalGroupType for the NameSpaceId.
        /// </summary>
        public GlobalGroupType GroupType
        {
            get
            {
                // This must stay the inverse of GetNamespaceId. For example, a row with
                // NameSpace_ID 109 reports Elevator, and GetNamespaceId(Elevator) gives 109 back.
                // Any id not listed, including the -1 that GetNamespaceId returns for unmapped
                // types, yields Unknown.
                switch (NamespaceId)
                {
                    case 107:
                        return GlobalGroupType.MonitorPoint;
                    case 113:
                        return GlobalGroupType.ControlPoint;
                    case 102:
                        return GlobalGroupType.Door;
                    case 109:
                        return GlobalGroupType.Elevator;
                    case 125:
                        return GlobalGroupType.AlarmPointGroup;
                    case 141:
                        return GlobalGroupType.ElevatorFloorGroup;
                    default:
                        return GlobalGroupType.Unknown;
                }
            }
        }

        #region Query Methods

        public static List<GlobalGroup> Enumerate()
        {
            List<GlobalGroup> groups = null;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList runs the query while the context is still open. A query left deferred
                // would only execute after the using block had disposed the context.
                groups = (from gg in db.GlobalGroups select gg).ToList();
            }

            return groups;
        }

        public static List<GlobalGroup> Enumerate(GlobalGroupType groupType)
        {
            List<GlobalGroup> groups = null;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // GetNamespaceId reads no column, so it gives one constant for the whole filter.
                // For a type the switch doesn't map, such as Unknown, the filter becomes
                // NameSpace_ID == -1.
                groups = (from gg in db.GlobalGroups
                          where gg.NameSpace_ID == GetNamespaceId(groupType)
                          select gg).ToList();
            }

            return groups;
        }

        /// <summary>
        /// Returns the corresponding NameSpaceId for the GlobalGroupType.
        /// </summary>
        /// <param name="groupType"></param>
        private static short GetNamespaceId(GlobalGroupType groupType)
        {
            // The value stays -1 for any type the switch below doesn't list, including
            // GlobalGroupType.Unknown.
            short namespaceId = -1;

            switch (groupType)
            {
                case GlobalGroupType.MonitorPoint:
                    namespaceId = 107;
                    break;
                case GlobalGroupType.ControlPoint:
                    namespaceId = 113;
                    break;
                case GlobalGroupType.Elevator:
                    namespaceId = 109;
                    break;
                case GlobalGroupType.Door:
                    namespaceId = 102;
                    break;
                case GlobalGroupType.AlarmPointGroup:
                    namespaceId = 125;
                    break;
                case GlobalGroupType.ElevatorFloorGroup:
                    namespaceId = 141;
                    break;
            }

            return namespaceId;
        }

        public static GlobalGroup Read(short groupId, GlobalGroupType groupType)
        {
            GlobalGroup group = null;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // PointNameSpace_ID is also a key column, so several rows can share this id and
                // namespace. FirstOrDefault returns the first of them, or null when none match.
                group = (from gg in db.GlobalGroups
                         where gg.GlobalGroup_ID == groupId && gg.NameSpace_ID == GetNamespaceId(groupType)
                         select gg).FirstOrDefault();
            }

            return group;
        }

        /// <summary>
        /// The same as the above, but accepting the NamespaceId rather than the
        /// GlobalGroupType.
        /// </summary>
        public static GlobalGroup Read(short groupId, short namespaceId)
        {
            GlobalGroup group = null;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // This uses the raw namespace id without mapping, so it can reach namespaces that
                // GlobalGroupType doesn't cover. The same first-or-null rule applies.
                group = (from gg in db.GlobalGroups
                         where gg.GlobalGroup_ID == groupId && gg.NameSpace_ID == namespaceId 
                         select gg).FirstOrDefault();
            }

            return group;
        }

        public static List<GlobalGroupPoints> EnumerateGlobalPoints(short groupId, GlobalGroupType groupType)
        {
            List<GlobalGroupPoints> points = null;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Rows must match both the group id and the mapped namespace. ToList returns an
                // empty list, not null, when nothing matches.
                points = (from gg in db.GlobalGroupPoints
                          where gg.GlobalGroup_ID == groupId 
                            && gg.NameSpace_ID == GetNamespaceId(groupType)
                          select gg).ToList();

            }

            return points;
        }

        public List<Node> Children
        {
            get
            {
                List<Node> nodes = null;

                using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Each read of this property calls the ID_GlobalGroupChildren procedure again
                    // in a fresh context and returns a new list, passing the group's Id and
                    // NameSpace_ID.
                    nodes = db.ID_GlobalGroupChildren(Id, NameSpace_ID).ToList();
                }

                return nodes;
            }
        }

        public bool IsGlobal
        {
            get
            {
                bool isGlobal = false;

                using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Only the first row's IsGlobalGroup is checked, and comparing it with true
                    // turns any other value into false. First throws if the procedure returns no
                    // rows.
                    isGlobal = (from x in db.ID_GlobalGroupIsGlobal(Id, NameSpace_ID)
                                select new { X = x.IsGlobalGroup }).First().X == true;
                }

                return isGlobal;
            }
        }

        /// <summary>
        /// Gets an icon ID for a give ScpStatus code and StatusReportType.
        /// </summary>
        /// <param name="code">
        /// A status code of type ScpStatus or ScpLocalStatus.
        /// </param>
        /// <param name="reportType"></param>
        /// <returns></returns>
        public static short GetIconStatusID(short code, short reportType)
        {
            short statusIconId = -1;

            using (SqlConnection cnx = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                cnx.Open();

                // The stored procedure takes the report type and the status code as smallint
                // inputs and returns the icon id through the @StatusIconId output parameter.
                using (SqlCommand cmd = new SqlCommand("ID_StatusIconRead_4xx", cnx))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    SqlParameter p = new SqlParameter("@StatusReportType_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetShort(p, reportType);
                    cmd.Parameters.Add(p);
                    p = new SqlParameter("@CodeDeterminedStatus", SqlDbType.SmallInt);
                    SqlParamHelper.SetShort(p, code);
                    cmd.Parameters.Add(p);
                    p = new SqlParameter("@StatusIconId", SqlDbType.SmallInt);
                    p.Direction = ParameterDirection.Output;
                    cmd.Parameters.Add(p);
                    // An output parameter's Value is filled only after the command has run, so it
                    // is read here, after ExecuteNonQuery, and converted by
                    // SqlParamHelper.GetShort.
                    cmd.ExecuteNonQuery();
                    statusIconId = SqlParamHelper.GetShort(p.Value);
                }
            }

            return statusIconId;
        }
        #endregion
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_GlobalGroup_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short GlobalGroup_ID
        {
            get
            {
                return this._GlobalGroup_ID;
            }
            set
            {
                // Notifications fire only when the value differs, so assigning the same id raises
                // nothing. Changing is raised before the field is stored and Changed after, in
                // that order.
                if ((this._GlobalGroup_ID != value))
                {
                    this.SendPropertyChanging();
                    this._GlobalGroup_ID = value;
                    this.SendPropertyChanged("GlobalGroup_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_NameSpace_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                // This follows the same pattern as GlobalGroup_ID. Changing this column also
                // changes what NamespaceId and GroupType report.
                if ((this._NameSpace_ID != value))
                {
                    this.SendPropertyChanging();
                    this._NameSpace_ID = value;
                    this.SendPropertyChanged("NameSpace_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_PointNameSpace_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short PointNameSpace_ID
        {
            get
            {
                return this._PointNameSpace_ID;
            }
            set
            {
                if ((this._PointNameSpace_ID != value))
                {
                    this.SendPropertyChanging();
                    this._PointNameSpace_ID = value;
                    this.SendPropertyChanged("PointNameSpace_ID");
                }
            }
        }
        
        public event PropertyChangingEventHandler PropertyChanging;
        
        public event PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// This runs before any column changes and passes the shared empty-named args. It does
        /// nothing when no handler is attached.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }
        
        /// <summary>
        /// Each notification builds a new args object that carries the changed property's name.
        /// </summary>
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
