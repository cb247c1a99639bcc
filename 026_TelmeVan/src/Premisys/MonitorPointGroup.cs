/*
 * LINQ to SQL entity for rows of dbo.MonitorPointGroup, with static helpers that query a group and
 * the points linked to it. Each helper opens its own PremisysDataContext from the system
 * connection string and runs its query with ToList before the context is disposed. Point queries
 * join MonitorPointGroupPoints to Nodes on both NameSpace_ID and Point_ID, then filter by group id
 * and by the Input or Door namespace. Column setters raise PropertyChanging before they assign and
 * PropertyChanged after, and only when the value differs.
 */
#pragma warning disable 1591

namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Collections.Generic;
	using System.Linq;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.MonitorPointGroup")]
	public class MonitorPointGroup : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Constant for every instance; it does not depend on the row's data.
		/// </summary>
		public override short NamespaceId
		{
			get
			{
				return 60;
			}
		}

		/// <summary>
		/// Exposes the primary key MPG_ID as the base class identifier.
		/// </summary>
		public override short Id
		{
			get
			{
				return MPG_ID;
			}
		}

		// -----------------------------------------------------------------------------------------------------
		public static MonitorPointGroup Read(short monitorPointGroupId)
		{
			MonitorPointGroup monitorPointGroup = null;
			using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				// FirstOrDefault yields null when no row has this id, so callers must check for
				// null, as EnumeratePoints does.
				monitorPointGroup = (from mpg in db.MonitorPointGroups where mpg.MPG_ID == monitorPointGroupId select mpg).FirstOrDefault<MonitorPointGroup>();
			}
			return (monitorPointGroup);
		}

		// -----------------------------------------------------------------------------------------------------
		public static List<MonitorPointGroup> Enumerate()
		{
			List<MonitorPointGroup> monitorPointGroups = null;
			using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				// ToList runs the query while the context is still open; a deferred query
				// enumerated after the using block would fail because its context was disposed.
				monitorPointGroups = db.MonitorPointGroups.ToList();
			}
			return (monitorPointGroups);
		}

        public List<MonitorPointGroupPoint> MonitorPoints
        {
            get
            {
                // Nothing is cached, so each read of this property runs a new database query.
                return EnumMonitorPointsForMpg(MPG_ID);
            }
        }

        public List<MonitorPointGroupPoint> DoorPoints
        {
            get
            {
                return EnumDoorPointsForMpg(MPG_ID);
            }
        }

        public List<Node> Points
        {
            get
            {
                List<Node> Points = null;
                using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    // The join needs both NameSpace_ID and Point_ID to match, because a Point_ID
                    // alone does not pick out one node. Unlike the Enum helpers, it returns the
                    // Node rows rather than the link rows.
                    Points =
                (from mpgp in db.MonitorPointGroupPoints
                 from node in db.Nodes
                 where mpgp.NameSpace_ID == node.NameSpace_ID && mpgp.Point_ID == node.Node_ID && mpgp.MPG_ID == this.MPG_ID
                 select node).ToList<Node>();
                }
                return (Points);
            }
        }

        public enum DoorState : int
        {
            ForcedOpen = 1,
            HeldOpen = 2,
            ForcedHelpOpen = 3
        }

        // --------------------------------------------------------------------------
        public static List<MonitorPointGroupPoint> EnumMonitorPointsForMpg(short monitorPointGroupId)
        {
            List<MonitorPointGroupPoint> Points = null;

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                Points =
                (from mpgp in db.MonitorPointGroupPoints
                 from node in db.Nodes
                 where mpgp.NameSpace_ID == node.NameSpace_ID && mpgp.Point_ID == node.Node_ID && mpgp.MPG_ID == monitorPointGroupId
                 where node.NameSpace_ID == Constants.NameSpaces.Input
                 select mpgp).ToList<MonitorPointGroupPoint>();
            }
            return (Points);
        }

        // --------------------------------------------------------------------------
        public static List<MonitorPointGroupPoint> EnumDoorPointsForMpg(short monitorPointGroupId)
        {
            List<MonitorPointGroupPoint> Points = null;

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                Points =
                (from mpgp in db.MonitorPointGroupPoints
                 from node in db.Nodes
                 where mpgp.NameSpace_ID == node.NameSpace_ID && mpgp.Point_ID == node.Node_ID && mpgp.MPG_ID == monitorPointGroupId
                 where node.NameSpace_ID == Constants.NameSpaces.Door
                 select mpgp).ToList<MonitorPointGroupPoint>();
            }
            return (Points);
        }


        // --------------------------------------------------------------------------
        public static List<MonitorPointGroupPoint> EnumDoorPointsForMpgByValue(short monitorPointGroupId, short value)
        {
            List<MonitorPointGroupPoint> Points = null;

            using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                Points =
                (from mpgp in db.MonitorPointGroupPoints
                 from node in db.Nodes
                 where mpgp.NameSpace_ID == node.NameSpace_ID && mpgp.Point_ID == node.Node_ID && mpgp.MPG_ID == monitorPointGroupId
                 where mpgp.Value_ID.Value == value
                 where node.NameSpace_ID == Constants.NameSpaces.Door
                 select mpgp).ToList<MonitorPointGroupPoint>();
            }
            return (Points);
        }


		// --------------------------------------------------------------------------
		public static List<Node> EnumeratePoints(short monitorPointGroupId)
		{
			// Starts empty, so an unknown group id gives an empty list rather than null.
			List<Node> lst = new List<Node>();
			MonitorPointGroup mpg = MonitorPointGroup.Read(monitorPointGroupId);
			if (mpg!=null)
			{
				// Runs a second query in a new context after Read's context is closed.
				lst = mpg.Points;
			}

			return (lst);
		}


		/// <summary>
		/// Backing fields named in the Storage attributes; LINQ to SQL fills these directly when
		/// loading rows, so no change events fire on load.
		/// </summary>
		private short _MPG_ID;

		private System.Nullable<short> _Mercury_MPG_Index;

		private System.Nullable<short> _SCP_ID;

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MPG_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short MPG_ID
		{
			get
			{
				return this._MPG_ID;
			}
			set
			{
				// Assigning the same value raises no events; SendPropertyChanging runs before the
				// field changes so listeners see the old value.
				if ((this._MPG_ID != value))
				{
					this.SendPropertyChanging();
					this._MPG_ID = value;
					this.SendPropertyChanged("MPG_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_MPG_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_MPG_Index
		{
			get
			{
				return this._Mercury_MPG_Index;
			}
			set
			{
				// Nullable comparison treats null and null as equal, so assigning null over null
				// raises nothing.
				if ((this._Mercury_MPG_Index != value))
				{
					this.SendPropertyChanging();
					this._Mercury_MPG_Index = value;
					this.SendPropertyChanged("Mercury_MPG_Index");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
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

		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// One shared instance serves every changing event, so PropertyChanging never reports which
		/// property is changing.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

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
				// A new args object is built on each call so it carries the name of the property
				// that changed.
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
