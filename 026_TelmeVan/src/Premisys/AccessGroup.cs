/*
 * Maps the dbo.AccessGroup and dbo.AccessGroupLevel tables for LINQ to SQL and wraps the queries
 * and stored procedures that manage access groups, their node records, access levels, cards and
 * reader assignments. Most methods open a short-lived PremisysDataContext on the system connection
 * string, run one query or procedure, and return plain lists or dictionaries once the context is
 * disposed. A group's display node is looked up under namespace 90 first and then 115. Door,
 * Ralvaria and elevator assignments come back keyed by ACR id, with -1 standing in for a missing
 * time zone; IncludesAcr combines them into a single reader type.
 */
namespace TelmeVan.Premisys
{
    using Logging;
    using Utilities;

    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Linq;
    using System.Linq.Expressions;

    using ElevatorDictionary = System.Collections.Generic.Dictionary<short, System.Collections.Generic.Dictionary<short, short>>;

    [Table(Name="dbo.AccessGroup")]
    public partial class AccessGroup : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
    {
        #region Data

        /// <summary>
        /// One shared instance with an empty property name is passed to every PropertyChanging
        /// event, so no per-change allocation is made.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        private Int16 _AccessGroup_ID;

        private Int16 _SITE_ID;

        #endregion Data

        #region Construction

        /// <summary>
        /// Returned by NamespaceId and used as the fallback namespace when looking up this group's
        /// node.
        /// </summary>
        private const Int16 _namespaceId = 115;

        public Node Node 
        {
            get
            {
                Node node = null;

                // When no node has been assigned, the lookup result is returned but not stored, so
                // each read of Node queries again until Refresh or Enumerate sets the field.
                if (this._node == null)
                {
                    // 90 - Version 1 compatible; 115 - NG 1.0
                    node = 
                        Premisys.Node.GetNode(90, this.AccessGroup_ID) ??
                        Premisys.Node.GetNode(_namespaceId, this.AccessGroup_ID);
                }
                else
                {
                    node = this._node;
                }

                return node;
            }

            private set
            {
                this._node = value;
            }
        }

        /// <summary>
        /// Unlike the Node getter, this stores the lookup result, using the same 90-then-115 order;
        /// it may store null when neither namespace has a node.
        /// </summary>
        public void Refresh()
        {
            this._node = 
                Premisys.Node.GetNode(90, this.AccessGroup_ID) ??
                Premisys.Node.GetNode(_namespaceId, this.AccessGroup_ID);
        }

        public override short NamespaceId
        {
            get { return _namespaceId; }
        }

        public override short Id
        {
            get { return this.AccessGroup_ID; }
        }

        #endregion Construction

        #region Accessor Methods

        /// <summary>
        /// Joins node rows to access group rows on equal ids within either namespace, so the result
        /// has one entry per matching node row and each group arrives with its node already
        /// attached.
        /// </summary>
        public static Collection<AccessGroup> Enumerate()
        {
            Collection<AccessGroup> ret = new Collection<AccessGroup>();

            using (var db = PremisysDataContextWrapper.DataContext)
            {
                var accessGroups =
                    from n_ag in db.Nodes
                    join ag in db.AccessGroups on n_ag.Node_ID equals ag.AccessGroup_ID
                    where
                        n_ag.NameSpace_ID == 90 // Old namespace for Access Group (DC v1.0)
                        || n_ag.NameSpace_ID == _namespaceId
                    select new { Access_Group = ag, node = n_ag };

                foreach (var agGroup in accessGroups)
                {
                    // Setting Node here saves the later Node getter from querying again.
                    agGroup.Access_Group.Node = agGroup.node;
                    ret.Add(agGroup.Access_Group);
                }
            }

            return ret;
        }

        #endregion Accessor Methods

        #region Controller Management

        public Collection<SCP> Controllers()
        {
            return Controllers(this.AccessGroup_ID);
        }

        #endregion Controller Management

        #region Access Group Management

        /// <summary>
        /// Uses the shared wrapper context rather than a new connection; SingleOrDefault returns
        /// null when no row matches.
        /// </summary>
        public static AccessGroup Read(short accessGroupId)
        {
            AccessGroup ret = null;

            using (var db = PremisysDataContextWrapper.DataContext)
            {
                ret = (from ag in db.AccessGroups where ag.AccessGroup_ID == accessGroupId select ag).SingleOrDefault();
            }

            return ret;
        }

        /// <summary>
        /// Does nothing when the id has no access group row.
        /// </summary>
        public static void DeleteLinkToCardAccessGroup(short accessGroupId)
        {
            AccessGroup accessGroup = Read(accessGroupId);

            if (accessGroup != null)
            {
                accessGroup.DeleteLinkToCardAccessGroup();
            }
        }

        public static void Delete(short accessGroupId)
        {
            // Venue off the instance call: Insure that the access group row is removed.
            //
            AccessGroup accessGroup = Read(accessGroupId);

            if (accessGroup != null)
            {
                accessGroup.Delete();
            }
        }

        /// <summary>
        /// The log message is marked non-localizable; the row removal itself is done by the
        /// ID_AccessGroupDelete stored procedure.
        /// </summary>
        [Localizable(false)]
        public void Delete()
        {
            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                db.ID_AccessGroupDelete(this.AccessGroup_ID);
                global::TelmeVan.AppContext.One.Logger.ServerLog(String.Format("The [DataContext] AccessGroup (ID={0}) is deleted.",
                    this.AccessGroup_ID), Category.DataUpdate);
            }
        }

        /// <summary>
        /// Only the card links are removed, through a stored procedure, and unlike Delete this
        /// writes no log entry.
        /// </summary>
        public void DeleteLinkToCardAccessGroup()
        {
            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                db.ID_AccessGroupRemoveCardAccessGroup(this.AccessGroup_ID);
            }
        }

        public List<AccessLevel> AccessLevels()
        {
            return AccessLevels(this.AccessGroup_ID);
        }

        /// <summary>
        /// Only levels linked through an AccessGroupLevel row are returned; an id with no links
        /// yields an empty list.
        /// </summary>
        public static List<AccessLevel> AccessLevels(short accessGroupId)
        {
            List<AccessLevel> ret;

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                ret =
                    (from accessLevel in db.AccessLevels
                     join link in db.AccessGroupLevels on accessLevel.AccessLvl_ID equals link.AccessLvl_ID
                     where link.AccessGroup_ID == accessGroupId
                     select accessLevel).ToList();
            }

            return ret;
        }

        [Localizable(false)]
        public static AccessGroup Create(short accessGroupId)
        {
            AccessGroup ret = null;

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                if (
                    (from ag in db.AccessGroups where ag.AccessGroup_ID == accessGroupId select ag).Any().Equals(false) 
                    )
                {
                    db.AccessGroups.InsertOnSubmit(
                        new AccessGroup()

                        {
                            AccessGroup_ID = accessGroupId,
                            SITE_ID = -1
                        });

                    db.SubmitChanges();

                    // The row is read back after SubmitChanges so the caller gets the stored
                    // entity rather than the object that was inserted.
                    ret = (from ag in db.AccessGroups where ag.AccessGroup_ID == accessGroupId select ag).FirstOrDefault();

                    global::TelmeVan.AppContext.One.Logger.ServerLog(String.Format("The [DataContext] AccessGroup (ID={0}) is created.",
                        accessGroupId), Category.DataUpdate);
                }
            }

            return ret;
        }

        /// <summary>
        /// Loads every existing id and asks Sequence.FindGap for one within 0 to Int16.MaxValue;
        /// when FindGap reports no id, null is returned and nothing is inserted.
        /// </summary>
        public static AccessGroup Create()
        {
            AccessGroup ret = null;

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                List<short> accessGroupIds = (from ag in db.AccessGroups select ag.AccessGroup_ID).ToList();

                short accessGroupId = 0;

                if (Sequence.FindGap(0, Int16.MaxValue, accessGroupIds, out accessGroupId))
                {
                    // Create(short) opens its own second context while this one is still open.
                    ret = Create(accessGroupId);
                }
            }

            return ret;
        }

        #endregion Access Group Management

        #region Access Control Management

        /// <summary>
        /// Maps each ACR id to its time zone. Only the first row for an ACR is kept. For example,
        /// rows (5, null) then (5, 3) give {5: -1}.
        /// </summary>
        public static Dictionary<short, short> EnumerateDoorAssignments(short accessGroupId)
        {
            Dictionary<short, short> ret = new Dictionary<short, short>();

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                var assignments = db.ID_AccessGroupDoorAssignments(accessGroupId);

                foreach (var assignment in assignments)
                {
                    if (ret.ContainsKey(assignment.ACR_ID).Equals(false))
                    {
                        if (assignment.TimeZone_ID.HasValue.Equals(false))
                        {
                            ret.Add(assignment.ACR_ID, -1);
                        }
                        else
                        {
                            ret.Add(assignment.ACR_ID, assignment.TimeZone_ID.Value);
                        }
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Uses the same first-row-wins and null-to-minus-one rules as EnumerateDoorAssignments,
        /// but reads the Ralvaria reader stored procedure.
        /// </summary>
        public static Dictionary<short, short> EnumerateRalvariaReaderAssignments(short accessGroupId)
        {
            Dictionary<short, short> ret = new Dictionary<short, short>();

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                var assignments = db.ID_AccessGroupRalvariaReaderAssignments(accessGroupId);

                foreach (var assignment in assignments)
                {
                    if (ret.ContainsKey(assignment.ACR_ID).Equals(false))
                    {
                        if (assignment.TimeZone_ID.HasValue.Equals(false))
                        {
                            ret.Add(assignment.ACR_ID, -1);
                        }
                        else
                        {
                            ret.Add(assignment.ACR_ID, assignment.TimeZone_ID.Value);
                        }
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// ToDictionary throws if two rows share an NdeLock_ID; time zone ids are taken as stored,
        /// with no -1 substitution.
        /// </summary>
        public static Dictionary<short, short> EnumerateNdeAssignments(short accessGroupId)
        {
            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                return
                    (
                        from s in db.NdeAccessGroupAssignments
                        where s.AccessGroup_ID == accessGroupId
                        select s
                    ).ToDictionary(s => s.NdeLock_ID, s => s.NdeTimeZone_ID);
            }
        }

        /// <summary>
        /// Builds ACR id, then floor number, then time zone. For example, rows (7, floor 2, tz 4)
        /// and (7, floor 3, null) give {7: {2: 4, 3: -1}}.
        /// </summary>
        public static ElevatorDictionary EnumerateElevatorAssignments(short accessGroupId)
        {
            ElevatorDictionary ret = new ElevatorDictionary();

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                var assignments = db.ID_AccessGroupElevatorAssignments(accessGroupId);

                foreach (var assignment in assignments)
                {
                    // The inner dictionary is created on the first row seen for each ACR so later
                    // floors append to it.
                    if (ret.ContainsKey(assignment.ACR_ID).Equals(false))
                    {
                        ret.Add(assignment.ACR_ID, new Dictionary<short, short>());
                    }

                    if (assignment.TimeZone_ID.HasValue)
                    {
                        // FloorNumber must have a value here, and a second row for the same ACR
                        // and floor makes Add throw.
                        ret[assignment.ACR_ID].Add((short)assignment.FloorNumber.Value, assignment.TimeZone_ID.Value);
                    }
                    else
                    {
                        ret[assignment.ACR_ID].Add((short)assignment.FloorNumber.Value, -1);
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Checked in order door, elevator, Ralvaria. Each later query runs only when the earlier
        /// kinds don't match. Unknown means none matched.
        /// </summary>
        public static AccessControlReader.ACRType IncludesAcr(short accessGroupId, short acrId)
        {
            // Returned only when none of the three lookups matches the reader.
            AccessControlReader.ACRType ret = AccessControlReader.ACRType.Unknown;

            // Each kind of assignment is fetched in full from the database and then searched for
            // acrId.
            Dictionary<short, short> doorAssignments = AccessGroup.EnumerateDoorAssignments(accessGroupId);

            // A door counts only when it has a time zone. An entry of -1 falls through to the
            // elevator and Ralvaria checks.
            if (doorAssignments.ContainsKey(acrId) && doorAssignments[acrId] != -1)
            {
                return AccessControlReader.ACRType.Door;
            }

            ElevatorDictionary elevatorAssignments = AccessGroup.EnumerateElevatorAssignments(accessGroupId);

            // Elevator and Ralvaria readers count whenever present, even when every time zone is
            // -1.
            if (elevatorAssignments.ContainsKey(acrId))
            {
                return AccessControlReader.ACRType.Elevator;
            }

            Dictionary<short, short> ralvariaAssignments = AccessGroup.EnumerateRalvariaReaderAssignments(accessGroupId);

            if (ralvariaAssignments.ContainsKey(acrId))
            {
                return AccessControlReader.ACRType.RalvariaReader;
            }

            return ret;
        }

        #endregion Access Control Management

        #region Card Management

        /// <summary>
        /// Cards are matched to this group through CardAccessGroup rows on card number; a group
        /// with no cards yields an empty list.
        /// </summary>
        public List<Card> EnumerateCards()
        {
            List<Card> ret = null;

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                ret = (
                    from cag in db.CardAccessGroups
                    join card in db.Cards on cag.Card_Number equals card.Card_Number
                    where cag.AccessGroup_ID == this.AccessGroup_ID
                    select card).ToList();
            }

            return ret;
        }

        #endregion Card Management

        /// <summary>
        /// Relies on Node, so it queries the node lookup each time unless a node is stored, and
        /// needs a node to exist to produce a name.
        /// </summary>
        public override string ToString()
        {
            return this.Node.Name;
        }

        /// <summary>
        /// Each card is linked separately by calling its AddAccessGroup with this group's id.
        /// </summary>
        public void AssignCards(IEnumerable<Card> cards)
        {
            foreach (Card card in cards)
            {
                card.AddAccessGroup(this.AccessGroup_ID);
            }
        }

        /// <summary>
        /// A missing group yields an empty list instead of null; otherwise the work passes to the
        /// instance TimeZones.
        /// </summary>
        public static List<TimeZone> TimeZones(short accessGroupId)
        {
            AccessGroup accessGroup = AccessGroup.Read(accessGroupId);

            if (accessGroup == null)
            {
                return new List<TimeZone>();
            }

            return accessGroup.TimeZones();
        }

        /// <summary>
        /// Calls Delete on each access level linked to this group, one call per level.
        /// </summary>
        public void ClearAccessLevels()
        {
            List<AccessLevel> accessLevels = this.AccessLevels();

            if (accessLevels != null)
            {
                accessLevels.ForEach(accessLevel => accessLevel.Delete());
            }
        }

        #region Columns

        /// <summary>
        /// The primary key; Create(short) and Create() pick its value, since nothing here generates
        /// it.
        /// </summary>
        [Column(Storage = "_AccessGroup_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short AccessGroup_ID
        {
            get
            {
                return this._AccessGroup_ID;
            }

            set
            {
                // Events fire only on a real change: PropertyChanging before the field is written,
                // PropertyChanged after, so LINQ to SQL change tracking sees the old value first.
                if (this._AccessGroup_ID != value)
                {
                    this.SendPropertyChanging();
                    this._AccessGroup_ID = value;
                    this.SendPropertyChanged("AccessGroup_ID");
                }
            }
        }

        /// <summary>
        /// Holds -1 for groups made by Create.
        /// </summary>
        [Column(Storage = "_SITE_ID", DbType = "SmallInt NOT NULL")]
        public short SITE_ID
        {
            get
            {
                return this._SITE_ID;
            }

            set
            {
                if (this._SITE_ID != value)
                {
                    this.SendPropertyChanging();
                    this._SITE_ID = value;
                    this.SendPropertyChanged("SITE_ID");
                }
            }
        }

        #endregion Columns

        #region Notification

        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// LINQ to SQL listens to this to snapshot the entity before its first change.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if (this.PropertyChanging != null)
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        /// <summary>
        /// A new args object carries the name of the property that changed.
        /// </summary>
        protected virtual void SendPropertyChanged(string propertyName)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion Notification
    }

    /// <summary>
    /// Link table between access groups and access levels; both columns together form the key, so
    /// one group can hold many levels and one level many groups.
    /// </summary>
    [Table(Name = "dbo.AccessGroupLevel")]
    public class AccessGroupLevel : INotifyPropertyChanging, INotifyPropertyChanged
    {
        #region Data

        /// <summary>
        /// Shared empty-name args for PropertyChanging, as in AccessGroup.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        private Int16 _AccessGroup_ID;

        private Int16 _AccessLvl_ID;

        #endregion Data

        #region Accessor Methods

        [Localizable(false)]
        public static void Create(short accessGroupId, short accessLevelId)
        {
            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                db.ID_AccessGroupLevelCreate(accessGroupId, accessLevelId);

                global::TelmeVan.AppContext.One.Logger.ServerLog(String.Format("The AccessGroupLevel is created. AccessGroupId={0}, AccessLevelId={1}",
                    accessGroupId, accessLevelId), Category.DataUpdate);
                
            }
        }

        #endregion Accessor Methods

        #region Columns

        /// <summary>
        /// Half of the composite key with AccessLvl_ID.
        /// </summary>
        [Column(Storage = "_AccessGroup_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short AccessGroup_ID
        {
            get
            {
                return this._AccessGroup_ID;
            }

            set
            {
                // Same change-only notification order as the AccessGroup columns.
                if (this._AccessGroup_ID != value)
                {
                    this.SendPropertyChanging();
                    this._AccessGroup_ID = value;
                    this.SendPropertyChanged("AccessGroup_ID");
                }
            }
        }

        /// <summary>
        /// The other half of the composite key.
        /// </summary>
        [Column(Storage = "_AccessLvl_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short AccessLvl_ID
        {
            get
            {
                return this._AccessLvl_ID;
            }

            set
            {
                // Raises PropertyChanging, writes the field, then raises PropertyChanged, only
                // when the value differs.
                if (this._AccessLvl_ID != value)
                {
                    this.SendPropertyChanging();
                    this._AccessLvl_ID = value;
                    this.SendPropertyChanged("AccessLvl_ID");
                }
            }
        }

        #endregion Columns

        #region Notification

        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Notifies listeners before a column value is changed.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if (this.PropertyChanging != null)
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        /// <summary>
        /// Notifies listeners with the changed column's property name.
        /// </summary>
        protected virtual void SendPropertyChanged(string propertyName)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion Notification
    }
}
