/*
 * Maps four database tables to LINQ to SQL entity classes: SubType, SystemLevelSpecification,
 * Thumbnail and TimeZone. Every mapped setter compares the new value with the stored one and, only
 * when they differ, raises PropertyChanging, writes the field, then raises PropertyChanged; LINQ
 * to SQL change tracking uses that pair. The static helpers each open their own
 * PremisysDataContext from AppContext.One.Settings, run one query, materialize the result and
 * dispose the context before returning. TimeZone rows are paired with Node rows that share their
 * ID and sit in namespace 9. Thumbnail.IsValid checks a table and column named in the system
 * database against the schema of the cardholders database.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.ComponentModel;
using System;

namespace TelmeVan.Premisys {
	/// <summary>
	/// Entity for dbo.SubType, keyed by the pair SubType_ID and NameSpace_ID, so a SubType_ID is
	/// unique only within a namespace.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.SubType")]
	public class SubType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// One shared instance with an empty property name, reused for every PropertyChanging
		/// raise, because the changing event here never reports which property is about to change.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _SubType_ID;
		
		private string _SubTypeName;
		
		private short _NameSpace_ID;

		public SubType()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SubType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short SubType_ID
		{
			get
			{
				return this._SubType_ID;
			}
			set
			{
				// Assigning the value already held raises no events, so the context does not see a
				// change when nothing changed.
				if ((this._SubType_ID != value))
				{
					// PropertyChanging is raised before the field is overwritten, so a listener
					// can still read the old value at that point.
					this.SendPropertyChanging();
					this._SubType_ID = value;
					this.SendPropertyChanged("SubType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SubTypeName", DbType="NVarChar(50)")]
		public string SubTypeName
		{
			get
			{
				return this._SubTypeName;
			}
			set
			{
				if ((this._SubTypeName != value))
				{
					this.SendPropertyChanging();
					this._SubTypeName = value;
					this.SendPropertyChanged("SubTypeName");
				}
			}
		}
		
		/// <summary>
		/// Second half of the composite primary key; both key properties must be set before an
		/// insert.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short NameSpace_ID
		{
			get
			{
				return this._NameSpace_ID;
			}
			set
			{
				if ((this._NameSpace_ID != value))
				{
					this.SendPropertyChanging();
					this._NameSpace_ID = value;
					this.SendPropertyChanged("NameSpace_ID");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Virtual so a subclass can hook or suppress notifications; when nobody is subscribed the
		/// call does nothing.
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
	}

	/// <summary>
	/// Entity for dbo.SystemLevelSpecification, keyed by SLS_ID together with Name. It also offers
	/// static accessors that fetch single named settings through a stored procedure rather than
	/// through this mapping.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.SystemLevelSpecification")]
	public class SystemLevelSpecification : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _SLS_ID;

		private string _Name;

		/// <summary>
		/// Nullable because the SmallInt column allows NULL.
		/// </summary>
		private System.Nullable<short> _Value;
				
		private string _Description;

		/// <summary>
		/// Setting names passed to the stored procedure by Read; the static properties below each
		/// use one of them.
		/// </summary>
		private const string ValueName_ALVL_EXTD = "ALVL_EXTD";
		private const string ValueName_ALVL_STD = "ALVL_STD";
		private const string ValueName_AccessGroups = "AccessGroups";
		private const string ValueName_EAL = "ELALVL";
		
		
		
		public SystemLevelSpecification()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SLS_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short SLS_ID
		{
			get
			{
				return this._SLS_ID;
			}
			set
			{
				if ((this._SLS_ID != value))
				{
					this.SendPropertyChanging();
					this._SLS_ID = value;
					this.SendPropertyChanged("SLS_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false, IsPrimaryKey=true)]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value", DbType="SmallInt")]
		public System.Nullable<short> Value
		{
			get
			{
				return this._Value;
			}
			set
			{
				// Nullable comparison treats null and a value as different, so going from null to
				// 5 or from 5 to null raises both events.
				if ((this._Value != value))
				{
					this.SendPropertyChanging();
					this._Value = value;
					this.SendPropertyChanged("Value");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(150)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				if ((this._Description != value))
				{
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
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
		/// Reads one named integer setting. temp is seeded with defaultValue and passed by ref to
		/// ID_SystemLevelSpecificationRead, which may overwrite it. If temp comes back null,
		/// defaultValue is returned instead. For example, with defaultValue 0 and a NULL output the
		/// result is 0. Each call opens and disposes its own context, so every read is a database
		/// round trip.
		/// </summary>
		private static int Read(string name, int defaultValue)
		{
			int result = 0;
			using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				int? temp = defaultValue;
				pdc.ID_SystemLevelSpecificationRead(name, ref temp);
				result = temp ?? defaultValue;
			}

			return result;
		}

		public static short AccessGroups
		{
			get
			{
				// Queried again on every access; nothing is cached. The int is narrowed to short,
				// so in the default unchecked context a stored 70000 would come back as 4464.
				short result = (short)Read(ValueName_AccessGroups, 0);
				return result;
			}
		}

		public static short ALVL_EXTD
		{
			get
			{
				short result = (short)Read(ValueName_ALVL_EXTD, 0);
				return result;
			}
		}

		public static short ALVL_STD
		{
			get
			{
				short result = (short)Read(ValueName_ALVL_STD, 0);
				return result;
			}
		}

		public static short EAL
		{
			get
			{
				short result = (short)Read(ValueName_EAL, 0);
				return result;
			}
		}
	}

	/// <summary>
	/// Entity for dbo.Thumbnail. Each row names a table and a field through TableName and
	/// FieldName, and IsValid checks those names against another database.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Thumbnail")]
	public class Thumbnail : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _Thumbnail_ID;
		
		private string _TableName;
		
		private string _FieldName;
		
		private short _StorageMode_ID;
		
		public Thumbnail()
		{
		}
		
		/// <summary>
		/// The database assigns the identity key. AutoSync.OnInsert makes LINQ to SQL copy the
		/// generated value back into Thumbnail_ID after SubmitChanges inserts the row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Thumbnail_ID", AutoSync=AutoSync.OnInsert, DbType="SmallInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public short Thumbnail_ID
		{
			get
			{
				return this._Thumbnail_ID;
			}
			set
			{
				if ((this._Thumbnail_ID != value))
				{
					this.SendPropertyChanging();
					this._Thumbnail_ID = value;
					this.SendPropertyChanged("Thumbnail_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TableName", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string TableName
		{
			get
			{
				return this._TableName;
			}
			set
			{
				if ((this._TableName != value))
				{
					this.SendPropertyChanging();
					this._TableName = value;
					this.SendPropertyChanged("TableName");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FieldName", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string FieldName
		{
			get
			{
				return this._FieldName;
			}
			set
			{
				if ((this._FieldName != value))
				{
					this.SendPropertyChanging();
					this._FieldName = value;
					this.SendPropertyChanged("FieldName");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StorageMode_ID", DbType="SmallInt NOT NULL")]
		public short StorageMode_ID
		{
			get
			{
				return this._StorageMode_ID;
			}
			set
			{
				if ((this._StorageMode_ID != value))
				{
					this.SendPropertyChanging();
					this._StorageMode_ID = value;
					this.SendPropertyChanged("StorageMode_ID");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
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
        /// ToList runs inside the using block so that all rows are loaded before the context is
        /// disposed; the empty list created first is simply replaced.
        /// </summary>
        public static List<Thumbnail> Enumerate() {
		    List<Thumbnail> result = new List<Thumbnail>();
            using (PremisysDataContext pdc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr)) {
                result = pdc.Thumbnails.ToList();
            }

            return result;
        }

        /// <summary>
        /// Returns whichever row the database yields first, because there is no OrderBy, and
        /// returns null when the table is empty.
        /// </summary>
        public static Thumbnail Read() {
		    Thumbnail result = null;
            using (PremisysDataContext pdc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr)) {
                result = pdc.Thumbnails.FirstOrDefault();
            }

            return result;
        }
		
		[System.ComponentModel.Localizable(false)]
		public static bool IsValid()
		{
			bool result = false;
			Thumbnail tn = Thumbnail.Read();
			if (tn != null)
			{
				using (var odbConn = new System.Data.SqlClient.SqlConnection(TelmeVan.AppContext.One.Settings.CardholdersDBConnStr))
				{
					odbConn.Open();
					// xtype 'u' limits the match to user tables, and the join on id ties each
					// column to its table. The names go in as parameters, not into the SQL text.
					// The if/else always returns exactly one row holding 1 or 0, so ExecuteScalar
					// has a value to convert.
					string sql = "if exists(SELECT * FROM sysobjects t INNER JOIN syscolumns c ON t.id = c.id WHERE t.xtype='u' AND t.Name = @tableName AND c.Name = @columnName) select 1 else select 0";
					using (System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(sql, odbConn))
					{
						cmd.Parameters.AddWithValue("@tableName", tn.TableName);
						cmd.Parameters.AddWithValue("@columnName", tn.FieldName);
						// The scalar is compared as text, so any result other than 1 counts as
						// invalid.
						result = cmd.ExecuteScalar().ToString() == "1";
					}
				}
			}

			return result;
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TimeZone")]
	public partial class TimeZone : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Shared changing-event args with an empty property name, as in the other entities.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _TimeZone_ID;
		
		private short _TimeZoneMode_ID;
		
		private bool _IsOverride;

        /// <summary>
        /// Node names that, together with IsSystemGenerated, identify the two built-in zones looked
        /// up by SystemAlwaysActiveTimeZoneID and SystemNeverActiveTimeZoneID.
        /// </summary>
        public const string ALWAYS_ACTIVE_TIMEZONE_NAME = "*Always*Active*";
        public const string NEVER_ACTIVE_TIMEZONE_NAME = "*Never*Active*";
		
		/// <summary>
		/// Node namespace used by every TimeZone query that joins Nodes, and also reported through
		/// NamespaceId.
		/// </summary>
		private const short _namespaceId = 9;

        public TimeZone()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimeZone_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short TimeZone_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimeZoneMode_ID", DbType="SmallInt NOT NULL")]
		public short TimeZoneMode_ID
		{
			get
			{
				return this._TimeZoneMode_ID;
			}
			set
			{
				if ((this._TimeZoneMode_ID != value))
				{
					this.SendPropertyChanging();
					this._TimeZoneMode_ID = value;
					this.SendPropertyChanged("TimeZoneMode_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsOverride", DbType="bit NOT NULL")]
		public bool IsOverride
		{
			get
			{
				return this._IsOverride;
			}
			set
			{
				if ((this._IsOverride != value))
				{
					this.SendPropertyChanging();
					this._IsOverride = value;
					this.SendPropertyChanged("IsOverride");
				}
			}
		}
			
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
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
        /// Overrides from AccessUIBase that expose this zone's namespace and its TimeZone_ID as the
        /// generic identity.
        /// </summary>
        public override short NamespaceId
        {
			get {return TimeZone._namespaceId;}
        }
		public override short Id
		{
			get {return TimeZone_ID;}
		}

        /// <summary>
        /// Returns only zones that have a Node row with the same ID in namespace 9; a zone with no
        /// such node is left out. The query runs once, through ToList, while the context is still
        /// open.
        /// </summary>
        public static List<TimeZone> Enumerate() {
            List<TimeZone> result = new List<TimeZone>();
            using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                var q = from tz in pdc.TimeZones
                        join node in pdc.Nodes
                        on tz.TimeZone_ID equals node.Node_ID
                        where node.NameSpace_ID == _namespaceId
                        select new { TZone = tz, N = node };

                var q1 = q.ToList();
                foreach (var z in q1) {
                    // Assigns the joined Node row to _node, so each returned zone carries the node
                    // fetched in this same query.
                    z.TZone._node = z.N;
                    result.Add(z.TZone);
                }
            }

            return result;
        }

		/// <summary>
		/// Returns the TimeZone_ID of the first zone whose ToString equals timeZoneName, not its
		/// position in the list, and returns -1 when there is no match. The match is exact and
		/// case-sensitive. For example, if the list holds zones with IDs 3 and 7 and only the
		/// second has that name, the result is 7. Zones without a node render as an empty string,
		/// so an empty name matches them.
		/// </summary>
		public static int TimeZoneIndex(List<TimeZone> allTimeZones, string timeZoneName)
		{
			int result = -1;
			TimeZone tz = allTimeZones.Where(t => t.ToString() == timeZoneName).FirstOrDefault();
			if (tz != null)
			{
				result = tz.TimeZone_ID;
			}
			return result;
		}

		/// <summary>
		/// Enumerates every zone on each call; callers that look up many names can load the list
		/// once and use the other overload.
		/// </summary>
		public static int TimeZoneIndex(string timeZoneName)
		{
			List<TimeZone> allTimeZones = TimeZone.Enumerate();
			return TimeZoneIndex(allTimeZones, timeZoneName);
		}

		/// <summary>
		/// Shows the node's name, or an empty string when Node is null.
		/// </summary>
		public override string ToString()
		{
			string result = string.Empty;
			if (this.Node != null)
			{
				result = this.Node.Name;
			}

			return result;
		}

		/// <summary>
		/// Obtains the TimeZone specified by the passed in TimeZone_ID.
		/// </summary>
		/// <param name="timeZoneId">the TimeZone_ID specified for the TimeZone to obtain</param>
		/// <returns>The requested TimeZone.</returns>
		public static TimeZone Read(short timeZoneId)
		{
			// The cast to int selects the int overload. Without it the call would resolve to this
			// same method and recurse until the stack overflows.
			return Read((int)timeZoneId);
		}

		/// <summary>
		/// Obtains the TimeZone specified by the passed in TimeZone_ID.
		/// </summary>
		/// <param name="timeZoneId">the TimeZone_ID specified for the TimeZone to obtain</param>
		/// <returns>The requested TimeZone.</returns>
        public static TimeZone Read(int timeZoneId)
        {
            // Returns null when no zone has that ID. Unlike Enumerate, this query does not join
            // Nodes, so _node is not assigned here.
            TimeZone result = null;
            using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                result = pdc.TimeZones.FirstOrDefault(tz => tz.TimeZone_ID == timeZoneId);
            }

            return result;
        }

		/// <summary>
		/// Intervals associated with the current TimeZone.
		/// </summary>
		public List<TimeZoneInterval> Intervals
		{
			// Runs a fresh query on every read and returns a new list, which is empty when the
			// zone has no intervals.
			get
			{
				List<TimeZoneInterval> result = null;

				using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					result = pdc.TimeZoneIntervals.Where(tzi => tzi.TimeZone_ID == TimeZone_ID).ToList();
				}

				return result;
			}
		}

		/// <summary>
		/// The Controllers signed up for the TimeZone.
		/// </summary>
		public List<SCP> Controllers
		{
			get
			{
				List<SCP> result = null;

				using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					// SCP_ID is cast to short? to match the SCPTimeZones column type; link rows
					// with a NULL SCP_ID match nothing. A controller linked more than once appears
					// once per link row.
					result = (from scptz in pdc.SCPTimeZones
							  join scp in pdc.SCPs
							  on scptz.SCP_ID equals (short?)scp.SCP_ID
							  where scptz.TimeZone_ID == this.TimeZone_ID
							  select scp).ToList();
				}

				return result;
			}
		}

        /// <summary>
        /// Returns an empty list rather than null when the ID is unknown; otherwise it runs one
        /// query to find the zone and a second to fetch its intervals.
        /// </summary>
        public static List<TimeZoneInterval> EnumerateIntervals(short timeZoneId)
        {
			List<TimeZoneInterval> result = new List<TimeZoneInterval>();

			TimeZone timeZone = Read(timeZoneId);
			if (timeZone != null)
			{
				result = timeZone.Intervals;
			}

			return result;
		}

		/// <summary>
		/// Same pattern as EnumerateIntervals: an empty list for an unknown ID, otherwise the
		/// zone's Controllers.
		/// </summary>
		public static List<SCP> EnumerateControllers(short timeZoneId)
		{
			List<SCP> result = new List<SCP>();

			TimeZone timeZone = Read(timeZoneId);
			if (timeZone != null)
			{
				result = timeZone.Controllers;
			}

			return result;
		}

        /// <summary>
        /// Uses the same join and filter as Enumerate, so it counts exactly the zones Enumerate
        /// would return; the count is computed in SQL rather than by loading rows.
        /// </summary>
        public static int Count {
            get {
                int result = 0;
                using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                    result = (from tz in pdc.TimeZones
                              join node in pdc.Nodes
                              on tz.TimeZone_ID equals node.Node_ID
                              where node.NameSpace_ID == _namespaceId
                              select tz).Count();
                }

                return result;
            }
        }

        /// <summary>
        /// The time zone id of a system generated time zone which should always be active.
        /// </summary>
        public static Nullable<short> SystemAlwaysActiveTimeZoneID {
            // Requires all three conditions: namespace 9, the exact reserved name and
            // IsSystemGenerated. A user-made zone with the same name is not returned. The result
            // is null when no such zone exists.
            get {
				using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
					var alwaysActiveTimeZone = (from tz in pdc.TimeZones
												join node in pdc.Nodes
												on tz.TimeZone_ID equals node.Node_ID
												where node.NameSpace_ID == _namespaceId &&
													  node.Name.Equals(ALWAYS_ACTIVE_TIMEZONE_NAME) &&
													   node.IsSystemGenerated
												select tz).FirstOrDefault();
					if (alwaysActiveTimeZone != null) {
						return alwaysActiveTimeZone.TimeZone_ID;
					}
				}

				return null;
            }
        }

        /// <summary>
        /// The time zone id of a system generated time zone which should never be active.
        /// </summary>
        public static Nullable<short> SystemNeverActiveTimeZoneID {
            // Same lookup as SystemAlwaysActiveTimeZoneID, but for the never-active name; the
            // result is null when no system-generated zone has that name.
            get {
				using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
					var alwaysActiveTimeZone = (from tz in pdc.TimeZones
												join node in pdc.Nodes
												on tz.TimeZone_ID equals node.Node_ID
												where node.NameSpace_ID == _namespaceId &&
													  node.Name.Equals(NEVER_ACTIVE_TIMEZONE_NAME) &&
													   node.IsSystemGenerated
												select tz).FirstOrDefault();
					if (alwaysActiveTimeZone != null) {
						return alwaysActiveTimeZone.TimeZone_ID;
					}
				}

				return null;
			}
        }
    }
}
