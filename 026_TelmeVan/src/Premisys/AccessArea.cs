/*
 * Maps one row of the dbo.AccessArea table for LINQ to SQL and offers static lookups over that
 * table. Each lookup opens its own PremisysDataContext using
 * AppContext.One.Settings.SystemDBConnStr, runs its query to a list or single object inside the
 * using block, and disposes the context before returning. Each column setter raises
 * PropertyChanging before storing a new value and PropertyChanged after storing it, but only when
 * the value really differs, so change tracking and bound views see only real edits.
 */
using System;
using System.Collections.Generic;
using System.Data.Linq.Mapping;
using System.Linq;

namespace TelmeVan.Premisys {
    using System.ComponentModel;
    using System.Data.Linq;

    [Table(Name = "dbo.AccessArea")]
    public class AccessArea : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged {
        private const Int16 _namespaceId = 33;

        /// <summary>
        /// Shared by every PropertyChanging raise so that no setter allocates new event args;
        /// listeners therefore receive an empty property name and cannot tell which property is
        /// about to change.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        private Int16 _AccessArea_ID;

        private Nullable<Int16> _Multi_Occupancy;

        private Nullable<Int16> _Occupancy_Control_Enable;

        private Nullable<Int32> _Occupancy_Set;

        private Nullable<Int32> _Occupancy_Max;

        private Nullable<Int32> _Occupancy_Up;

        private Nullable<Int32> _Occupancy_Down;

        private Nullable<Int16> _AccessAreaMode_ID;

        private Nullable<Int16> _Flags;

        /// <summary>
        /// Feeds the primary key to AccessUIBase as the generic identifier.
        /// </summary>
        public override Int16 Id {
            get { return AccessArea_ID; }
        }

        public override Int16 NamespaceId {
            get { return 33; }
        }

        /// <summary>
        /// Returns every row, or an empty list when the table is empty.
        /// </summary>
        public static List<AccessArea> Enumerate() {
            List<AccessArea> items = new List<AccessArea>();

            using (PremisysDataContext DALObj = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                // ToList runs the query while the context is still open; a deferred query used
                // after the using block would fail on the disposed context.
                items = DALObj.AccessAreas.ToList<AccessArea>();
            } // using

            return items;
        }

        /// <summary>
        /// Returns null rather than throwing when no row has this key.
        /// </summary>
        public static AccessArea Read(Int16 accessAreaId) {
            AccessArea entry = null;

            using (PremisysDataContext DALObj = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                entry = DALObj.AccessAreas.Where(aa => aa.AccessArea_ID == accessAreaId).FirstOrDefault();
            } // using

            return entry;
        }

        /// <summary>
        /// Runs a new query with a new context on every read, so callers needing the list more than
        /// once should keep the result.
        /// </summary>
        public List<SCP> Controllers {
            get {
                List<SCP> items = null;

                using (PremisysDataContext DALObj = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                    // Joins the SCPAccessAreas link rows to SCPs. The cast to short? makes both
                    // join keys the same nullable type, so link rows whose SCP_ID is null match no
                    // controller. An SCP linked to this area by two link rows appears twice in the
                    // list.
                    items = (from scpaa in DALObj.SCPAccessAreas
                             join scp in DALObj.SCPs on scpaa.SCP_ID equals (short?)scp.SCP_ID
                             where scpaa.AccessArea_ID == AccessArea_ID
                             select scp).ToList<SCP>();
                } // using

                return items;
            }
        }

        /// <summary>
        /// Returns an empty list, not null, when the area id does not exist. A found area costs two
        /// contexts: one for Read and one for the Controllers query.
        /// </summary>
        public static List<SCP> EnumerateControllers(Int16 accessAreaId) {
            List<SCP> items = new List<SCP>();
            AccessArea aa = Read(accessAreaId);
            if (aa != null)
                items = aa.Controllers;

            return items;
        }

        public AccessArea() {
        }

        /// <summary>
        /// Primary key. Like every column below, the setter compares the values before notifying,
        /// so assigning the current value raises no events.
        /// </summary>
        [Column(Storage = "_AccessArea_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public Int16 AccessArea_ID {
            get { return this._AccessArea_ID; }
            set {
                if (this._AccessArea_ID != value) {
                    this.SendPropertyChanging();
                    this._AccessArea_ID = value;
                    this.SendPropertyChanged("AccessArea_ID");
                }
            }
        }

        [Column(Storage = "_Multi_Occupancy", DbType = "SmallInt")]
        public Nullable<Int16> Multi_Occupancy {
            get { return this._Multi_Occupancy; }
            set {
                // Nullable comparison: null to null counts as equal and raises nothing, while 5
                // over null counts as a change and raises both events.
                if (this._Multi_Occupancy != value) {
                    this.SendPropertyChanging();
                    this._Multi_Occupancy = value;
                    this.SendPropertyChanged("Multi_Occupancy");
                }
            }
        }

        [Column(Storage = "_Occupancy_Control_Enable", DbType = "SmallInt")]
        public Nullable<Int16> Occupancy_Control_Enable {
            get { return this._Occupancy_Control_Enable; }
            set {
                if (this._Occupancy_Control_Enable != value) {
                    this.SendPropertyChanging();
                    this._Occupancy_Control_Enable = value;
                    this.SendPropertyChanged("Occupancy_Control_Enable");
                }
            }
        }

        [Column(Storage = "_Occupancy_Set", DbType = "Int")]
        public Nullable<Int32> Occupancy_Set {
            get { return this._Occupancy_Set; }
            set {
                // Int-typed column, unlike the SmallInt columns above, so values beyond the Int16
                // range fit here.
                if (this._Occupancy_Set != value) {
                    this.SendPropertyChanging();
                    this._Occupancy_Set = value;
                    this.SendPropertyChanged("Occupancy_Set");
                }
            }
        }

        [Column(Storage = "_Occupancy_Max", DbType = "Int")]
        public Nullable<Int32> Occupancy_Max {
            get { return this._Occupancy_Max; }
            set {
                if (this._Occupancy_Max != value) {
                    this.SendPropertyChanging();
                    this._Occupancy_Max = value;
                    this.SendPropertyChanged("Occupancy_Max");
                }
            }
        }

        [Column(Storage = "_Occupancy_Up", DbType = "Int")]
        public Nullable<Int32> Occupancy_Up {
            get { return this._Occupancy_Up; }
            set {
                if (this._Occupancy_Up != value) {
                    this.SendPropertyChanging();
                    this._Occupancy_Up = value;
                    this.SendPropertyChanged("Occupancy_Up");
                }
            }
        }

        [Column(Storage = "_Occupancy_Down", DbType = "Int")]
        public Nullable<Int32> Occupancy_Down {
            get { return this._Occupancy_Down; }
            set {
                if (this._Occupancy_Down != value) {
                    this.SendPropertyChanging();
                    this._Occupancy_Down = value;
                    this.SendPropertyChanged("Occupancy_Down");
                }
            }
        }

        [Column(Storage = "_AccessAreaMode_ID", DbType = "SmallInt")]
        public Nullable<Int16> AccessAreaMode_ID {
            get { return this._AccessAreaMode_ID; }
            set {
                if (this._AccessAreaMode_ID != value) {
                    this.SendPropertyChanging();
                    this._AccessAreaMode_ID = value;
                    this.SendPropertyChanged("AccessAreaMode_ID");
                }
            }
        }

        [Column(Storage = "_Flags", DbType = "smallint")]
        public Nullable<Int16> Flags {
            get { return this._Flags; }
            set {
                if (this._Flags != value) {
                    this.SendPropertyChanging();
                    this._Flags = value;
                    this.SendPropertyChanged("Flags");
                }
            }
        }

        /// <summary>
        /// LINQ to SQL subscribes here to snapshot the entity before its first change.
        /// </summary>
        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// The null check skips raising when nobody has subscribed, for example an entity created
        /// with new and never attached.
        /// </summary>
        protected virtual void SendPropertyChanging() {
            if ((this.PropertyChanging != null)) {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        /// <summary>
        /// Unlike PropertyChanging, this allocates args carrying the property name, so subscribers
        /// learn exactly which column changed.
        /// </summary>
        protected virtual void SendPropertyChanged(String propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
