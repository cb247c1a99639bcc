/*
 * Maps two database tables to LINQ to SQL entity classes, gives the access-level entity static
 * helpers for listing, reading, creating and deleting rows, and adds an abstract base for access
 * objects. Every helper opens its own PremisysDataContext and disposes it before returning, so
 * returned entities are detached from any context. Create searches for a free global ID and then
 * for a free index within the chosen SCP before calling the context's create method. Delete first
 * removes ElevAccessLevel records that only this access level still references, and only then
 * deletes the access level. Property setters raise change events so the context's change tracking
 * sees edits.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Data.Linq.Mapping;
using System.Data.Linq;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// Maps the AccessLevel table in the SystemDb.
    /// </summary>
    [global::System.Data.Linq.Mapping.TableAttribute(Name = "dbo.AccessLevel")]
    public class AccessLevel : INotifyPropertyChanging, INotifyPropertyChanged
    {
        /// <summary>
        /// Upper bound passed to Sequence.FindGap for new access level IDs; the per-SCP index
        /// search uses one less than this.
        /// </summary>
        private const short MAXACCESSGROUPS = 32000;

        /// <summary>
        /// Backing fields named in each Column attribute's Storage, so LINQ to SQL fills them
        /// directly when loading rows, without running the setters or raising change events.
        /// </summary>
        private short _AccessLvl_ID;
        private System.Nullable<System.DateTime> _ActivationDate;
        private System.Nullable<short> _EscortCode_ID;
        private System.Nullable<System.DateTime> _DeactivationDate;
        private System.Nullable<short> _SCP_ID;
        private System.Nullable<short> _Mercury_AccessLevel_Index;

        /// <summary>
        /// (INSA) Enumerate all access levels in the system.
        /// </summary>
        /// <returns>All the access levels in the system.</returns>
        public static List<AccessLevel> Enumerate()
        {
            // The context is disposed at the end of the using block, so ToList must run inside it
            // to load every row before the connection closes.
            List<AccessLevel> results = null;
            using (TelmeVan.Premisys.PremisysDataContext context = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDB_Database))
            {
                results = context.AccessLevels.ToList();
            }

            return results;
        }
        /// <summary>
        /// Read an AccessLevel record
        /// </summary>
        /// <param name="accessLevelId">Access level ID</param>
        /// <returns>The AccessLevel object</returns>
        public static AccessLevel Read(short accessLevelId)
        {
            AccessLevel result = null;
            using (TelmeVan.Premisys.PremisysDataContext context = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Gives null when no row has this ID; callers must check before using the result.
                result = context.AccessLevels.FirstOrDefault((al) => al.AccessLvl_ID == accessLevelId);
            }
            return result;
        }
        /// <summary>
        /// Deletes the current AccessLevel object from the database
        /// </summary>
        [Localizable(false)]
        public void Delete()
        {
            using (TelmeVan.Premisys.PremisysDataContext context = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Collects rows for every access level, not just this one, whose reader has
                // Reader_Cfg_ID 4 or 5 and whose TimeZone_ID is set and not -1. The whole set is
                // needed so the next steps can tell which of this level's IDs other access levels
                // also use.
                var allElevAccessLevelTimeZones = (from altz in context.AccessLevelTimeZones
                                                   join acr in context.AccessControlReaders
                                                   on altz.ACR_ID equals acr.ACR_ID
                                                   where (acr.Reader_Cfg_ID == 4 || acr.Reader_Cfg_ID == 5)
                                                   && altz.TimeZone_ID.HasValue && altz.TimeZone_ID.Value != -1
                                                   select altz).ToList();

                // Distinct TimeZone_ID values this access level uses on those readers; these are
                // the IDs later passed to ID_ElevAccessLevelDelete.
                var etIds = allElevAccessLevelTimeZones.Where(e => e.AccessLvl_ID == this.AccessLvl_ID)
                                                       .Select(e2 => e2.TimeZone_ID)
                                                       .Distinct().ToList();

                // Keeps only IDs that no other access level references in the collected rows.
                // Example: if this level uses 10 and 11 and level 8 also uses 11, only 10 is kept.
                var unUsedETIds = etIds.Where(eal => allElevAccessLevelTimeZones.Any(et => et.TimeZone_ID == eal && et.AccessLvl_ID != this.AccessLvl_ID) == false).ToList();

                foreach (var etId in unUsedETIds)
                {
                    // Value cannot throw here, because the query at the start of Delete kept only
                    // rows where TimeZone_ID.HasValue is true.
                    var ealId = etId.Value;
                    // An ID still referenced by overrides is left in place even when no other
                    // access level uses it.
                    if (ElevAccessLevel.IsUsedByOverrides(ealId) == false)
                        context.ID_ElevAccessLevelDelete(new short?(ealId));
                }
                // The access level itself is deleted only after the cleanup loop, because the
                // cleanup queries read the AccessLevelTimeZone rows that link this level.
                context.ID_AccessLevelDelete(new short?(this.AccessLvl_ID));
                AppContext.One.Logger.ServerLog(String.Format("The AccessLevel (ID={0}) is deleted.", this.AccessLvl_ID), TelmeVan.Logging.Category.DataUpdate);
            }
        }
        /// <summary>
        /// Creates an AccessLevel record
        /// </summary>
        /// <param name="scpId">SCP of the access level</param>
        /// <param name="activateDate">Activation date of the access level</param>
        /// <param name="deactivationDate">Deactivation date of the access level</param>
        /// <returns>The new AccessLevel object</returns>
        [Localizable(false)]
        public static AccessLevel Create(short scpId, DateTime activateDate, DateTime deactivationDate)
        {
            // Stays null when either gap search fails; the method then returns null without
            // logging.
            AccessLevel result = null;

            using (TelmeVan.Premisys.PremisysDataContext context = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                short newAccessLevelId;
                // IDs are loaded across all SCPs, so a new ID is unique in the whole table, not
                // just within one SCP.
                var existingAccessLevelIds = (from al in context.AccessLevels
                                              select al.AccessLvl_ID).ToList();
                // On success newAccessLevelId holds an unused ID inside the 0 to MAXACCESSGROUPS
                // range; on failure its value is not used.
                bool bGapFound = TelmeVan.Utilities.Sequence.FindGap(0, MAXACCESSGROUPS, existingAccessLevelIds, out newAccessLevelId);

                if (bGapFound)
                {
                    // Unlike the ID, the index only has to be free among access levels that belong
                    // to the same SCP, so two SCPs can reuse the same index.
                    var existingIndexList = (from al in context.AccessLevels
                                             where al.SCP_ID == scpId
                                             select (short)al.Mercury_AccessLevel_Index).ToList();
                    Int16 mercuryAccessLevelIndex;

                    // Set mercuryAccessLevelIndex after confirm a gap is found
                    bool bMercuryGapFound = TelmeVan.Utilities.Sequence.FindGap(0, (short)(MAXACCESSGROUPS - 1), existingIndexList, out mercuryAccessLevelIndex);
                    if (bMercuryGapFound)
                    {
                        // The new row is created with the caller's dates, the chosen ID and index,
                        // and null in the fifth argument.
                        context.ID_AccessLevelCreate(newAccessLevelId, scpId, activateDate, deactivationDate, null, mercuryAccessLevelIndex);
                        // Reads the new row back through the same context so the caller gets an
                        // entity carrying all the stored column values.
                        result = context.AccessLevels.FirstOrDefault((al) => al.AccessLvl_ID == newAccessLevelId);
                    }
                }

            }
            // Only a successful create is logged; a null result means no free ID or no free index
            // was found.
            if (result != null)
                AppContext.One.Logger.ServerLog(String.Format("The AccessLevel (ID={0}) is created.", result.AccessLvl_ID), TelmeVan.Logging.Category.DataUpdate);
            return result;
        }
        /// <summary>
        /// Enumerate all SCPs this access level is applied
        /// </summary>
        public List<SCP> EnumerateSCPs(short accessLevelID)
        {
            var results = new List<SCP>();
            // Uses the accessLevelID argument rather than this instance's ID.
            using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Joins each access level to the SCP with the same SCP_ID and keeps SCPs for the
                // given ID. Access levels whose SCP_ID is null never match, so they add nothing,
                // and the result is an empty list when nothing matches.
                results = context.AccessLevels
                         .Join(context.SCPs,
                             accessLevel => accessLevel.SCP_ID,
                             scp => scp.SCP_ID,
                             (accessLevel, scp) => new { accessLevel, scp })
                         .Where(h => h.accessLevel.AccessLvl_ID == accessLevelID)
                         .Select(h => h.scp)
                         .Distinct()
                         .ToList();
            }

            return results;
        }
        #region constructor

        /// <summary>
        /// LINQ to SQL needs a public parameterless constructor to create entities when it loads
        /// rows.
        /// </summary>
        public AccessLevel()
        {
        }
        #endregion
        #region Column Mapping

        /// <summary>
        /// Primary key of the table; Read, Create and Delete all locate rows by this value.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AccessLvl_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short AccessLvl_ID
        {
            get
            {
                return this._AccessLvl_ID;
            }
            set
            {
                // Events fire only when the value actually changes, and the changing event comes
                // before the assignment so the change tracker can record the old value first.
                if ((this._AccessLvl_ID != value))
                {
                    this.SendPropertyChanging();
                    this._AccessLvl_ID = value;
                    this.SendPropertyChanged("AccessLvl_ID");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActivationDate", DbType = "DateTime")]
        public System.Nullable<System.DateTime> ActivationDate
        {
            get
            {
                return this._ActivationDate;
            }
            set
            {
                // The lifted != on nullable values treats two nulls as equal and null versus a
                // date as different, so setting null over null raises no events.
                if ((this._ActivationDate != value))
                {
                    this.SendPropertyChanging();
                    this._ActivationDate = value;
                    this.SendPropertyChanged("ActivationDate");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_EscortCode_ID", DbType = "SmallInt")]
        public System.Nullable<short> EscortCode_ID
        {
            get
            {
                return this._EscortCode_ID;
            }
            set
            {
                if ((this._EscortCode_ID != value))
                {
                    this.SendPropertyChanging();
                    this._EscortCode_ID = value;
                    this.SendPropertyChanged("EscortCode_ID");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DeactivationDate", DbType = "DateTime")]
        public System.Nullable<System.DateTime> DeactivationDate
        {
            get
            {
                return this._DeactivationDate;
            }
            set
            {
                if ((this._DeactivationDate != value))
                {
                    this.SendPropertyChanging();
                    this._DeactivationDate = value;
                    this.SendPropertyChanged("DeactivationDate");
                }
            }
        }

        /// <summary>
        /// SCP that owns the access level; EnumerateSCPs joins on this column, and Create uses it
        /// to scope the index search.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt")]
        public System.Nullable<short> SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                if ((this._SCP_ID != value))
                {
                    this.SendPropertyChanging();
                    this._SCP_ID = value;
                    this.SendPropertyChanged("SCP_ID");
                }
            }
        }

        /// <summary>
        /// Index chosen by Create from free values within the same SCP; Create casts it to short
        /// when loading existing indexes.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_AccessLevel_Index", DbType = "SmallInt")]
        public System.Nullable<short> Mercury_AccessLevel_Index
        {
            get
            {
                return this._Mercury_AccessLevel_Index;
            }
            set
            {
                if ((this._Mercury_AccessLevel_Index != value))
                {
                    this.SendPropertyChanging();
                    this._Mercury_AccessLevel_Index = value;
                    this.SendPropertyChanged("Mercury_AccessLevel_Index");
                }
            }
        }
        #endregion

        #region INotifyPropertyChanging and INotifyPropertyChanged
        /// <summary>
        /// Raised by the setters; the data context subscribes to these to track edits on entities
        /// it has loaded.
        /// </summary>
        public event PropertyChangingEventHandler PropertyChanging;
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Passes the shared args with an empty property name, so handlers learn only that some
        /// property is about to change.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        /// <summary>
        /// One static instance is shared by every entity and every setter call, so no new args
        /// object is allocated per change.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        #endregion
    }

    /// <summary>
    /// Maps the AccessLevelTimeZone table in the SystemDB
    /// </summary>
    [Table(Name = "dbo.AccessLevelTimeZone")]
    public class AccessLevelTimeZone : INotifyPropertyChanging, INotifyPropertyChanged
    {
        /// <summary>
        /// Backing fields for the columns; AccessLvl_ID and ACR_ID together form the row's key.
        /// </summary>
        private short _AccessLvl_ID;
        private short _ACR_ID;
        private System.Nullable<short> _TimeZone_ID;

        /// <summary>
        /// Create an access level timezone record
        /// </summary>
        /// <param name="accessLevelId">AccessLevelId</param>
        /// <param name="acrId">ACRId</param>
        /// <param name="timeZoneId">TimeZoneId</param>
        [Localizable(false)]
        public static void Create(short accessLevelId, short acrId, short timeZoneId)
        {
            // Adds one link row for the access level and reader with the given time zone, then
            // logs all three IDs after the create call.
            using (TelmeVan.Premisys.PremisysDataContext context = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                context.ID_AccessLevelTimeZoneCreate(accessLevelId, acrId, timeZoneId);
                AppContext.One.Logger.ServerLog(String.Format("The new AccessLevelTimeZone is created. AccessLevelId={0}, AcrId={1}, TimeZoneId={2}",accessLevelId, acrId, timeZoneId), TelmeVan.Logging.Category.DataUpdate);
            }
        }
        #region constructor

        public AccessLevelTimeZone()
        {
        }
        #endregion

        #region Column Mapping

        /// <summary>
        /// Part of a composite key with ACR_ID, so each access level has at most one row per
        /// reader.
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
                if ((this._AccessLvl_ID != value))
                {
                    this.SendPropertyChanging();
                    this._AccessLvl_ID = value;
                    this.SendPropertyChanged("AccessLvl_ID");
                }
            }
        }

        [Column(Storage = "_ACR_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short ACR_ID
        {
            get
            {
                return this._ACR_ID;
            }
            set
            {
                if ((this._ACR_ID != value))
                {
                    this.SendPropertyChanging();
                    this._ACR_ID = value;
                    this.SendPropertyChanged("ACR_ID");
                }
            }
        }

        /// <summary>
        /// Nullable; AccessLevel.Delete skips rows where this is null or -1 when looking for
        /// ElevAccessLevel IDs.
        /// </summary>
        [Column(Storage = "_TimeZone_ID", DbType = "SmallInt")]
        public Nullable<short> TimeZone_ID
        {
            get
            {
                return this._TimeZone_ID;
            }
            set
            {
                if ((this._TimeZone_ID != value))
                {
                    this.SendPropertyChanging();
                    this._TimeZone_ID = value;
                    this.SendPropertyChanged("TimeZone_ID");
                }
            }
        }
        #endregion
        #region INotifyPropertyChanging and INotifyPropertyChanged
        public event PropertyChangingEventHandler PropertyChanging;
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Same pattern as in AccessLevel: uses the shared empty-name args, and does nothing when
        /// no handler is attached.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        #endregion
    }

    /// <summary>
    /// Provides access to TableNamespaceID field
    /// </summary>
    public abstract class AccessUIBase
    {

        /// <summary>
        /// The node this object corresponds to
        /// </summary>
        protected Node _node;

        /// <summary>
        /// The NamespaceId for this object type
        /// </summary>
        public abstract short NamespaceId { get; }

        /// <summary>
        /// The primary key value (id) for this object
        /// </summary>
        public abstract short Id { get; }
        /// <summary>
        /// Gets the System wide Node object for this instance of
        /// the type of access object.
        /// </summary>
        public Node Node
        {
            // Loads the node lazily on first access and caches it in _node; if GetNode returns
            // null, the lookup runs again on the next access.
            get
            {
                if (_node == null)
                {
                    _node = Node.GetNode(NamespaceId, Id);
                }
                return _node;
            }
        }
        /// <summary>
        /// Gets fresh information from the Database
        /// </summary>
        public void Refresh()
        {
            // Replaces the cached node unconditionally, so later reads of Node see current
            // database state.
            _node = Node.GetNode(NamespaceId, Id);
        }
        /// <summary>
        /// Two Access Objects are the same if they have
        /// the same TableNamespaceID and KeyID
        /// </summary>
        public override bool Equals(object obj)
        {
            bool isSame = false;
            // The is test is false for null and for unrelated types, so Equals returns false for
            // them. Objects of different subclasses compare equal when both keys match.
            if (obj is AccessUIBase)
            {
                AccessUIBase o = (AccessUIBase)obj;
                if (o.NamespaceId == this.NamespaceId
                    && o.Id == this.Id)
                    isSame = true;
            }
            return isSame;
        }
        /// <summary>
        /// Need to override to make equals possible
        /// </summary>
        public override int GetHashCode()
        {
            // Builds the hash from the same two values that Equals compares, so equal objects
            // always get equal hashes. Example: NamespaceId 3 and Id 5 give 3 << 16 = 196608, plus
            // 5, so 196613.
            int value = NamespaceId << 16;
            return value + Id;
        }
    }
}
