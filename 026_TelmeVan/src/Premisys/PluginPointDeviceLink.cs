/*
 * Maps rows of the dbo.PluginPointDeviceLink table. Each row ties a point, identified by
 * Namespace_ID and Node_ID, to a plugin device, identified by PluginDeviceNamespace_Id and
 * PluginDeviceNode_Id. Static helpers read, create, update and delete these links, and each opens
 * its own PremisysDataContext from the system connection string and disposes it before returning,
 * so returned objects are not tied to a live context. All reads except GetLinkedDevicesWithName go
 * through the ID_PluginPointDeviceLinkRead stored procedure and are copied by the private
 * result-row constructor. Property setters raise change events so a tracking context can follow
 * edits.
 */
#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Collections.Generic;
	using System.Linq;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.PluginPointDeviceLink")]
	public class PluginPointDeviceLink : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Shared by every SendPropertyChanging call, so changing events carry an empty property
		/// name rather than the one being changed, and no new args object is allocated per change.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private int _Link_ID;

		private short _Namespace_ID;

		private short _Node_ID;

		private short _PluginDeviceNamespace_Id;

		private short _PluginDeviceNode_Id;

		/// <summary>
		/// Nullable, so a link can be true, false or unset; ReadDefault treats unset the same as
		/// false.
		/// </summary>
		private System.Nullable<bool> _IsDefault;

        /// <summary>
        /// Not a mapped column, so LINQ to SQL neither loads nor saves it; only
        /// GetLinkedDevicesWithName and the name-taking copy constructor fill it, and objects built
        /// from stored-procedure rows leave it null.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Returns the links of one point by passing only the point's namespace and node to the
        /// read procedure; a null pointNamespace_ID is forwarded as null.
        /// </summary>
        public static System.Collections.Generic.List<PluginPointDeviceLink> GetLinkedDevices(Nullable<short> pointNamespace_ID, short pointNode_ID)
        {
            System.Collections.Generic.List<PluginPointDeviceLink> links = null;
            using (PremisysDataContext ctx = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList runs inside the using block so the rows are read before the context is
                // disposed; a deferred query enumerated later would run against a disposed
                // context.
                links = ctx.ID_PluginPointDeviceLinkRead(null, pointNamespace_ID, pointNode_ID, null, null)
                    .Select(link => new PluginPointDeviceLink(link))
                    .ToList();
            }
            return links;
        }

        /// <summary>
        /// Looks up a single link by its identity key and returns null when no row comes back;
        /// Read(int) sends the same arguments.
        /// </summary>
        public static PluginPointDeviceLink GetLinkedDeviceByID(int linkedDeviceID)
        {
            PluginPointDeviceLink link = null;
            using (PremisysDataContext ctx = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                link = ctx.ID_PluginPointDeviceLinkRead(linkedDeviceID, null, null, null, null)
                    .Select(l => new PluginPointDeviceLink(l))
                    .FirstOrDefault();
            }
            return link;
        }

        /// <summary>
        /// Returns the links of one point together with each device's node name. Unless the current
        /// thread principal is a security administrator, a device is dropped when any group of
        /// userId has a hardware-filter row for it with ViewPermissionDeny set; for example, a user
        /// in groups A and B loses device (3, 12) if A denies it, whatever B says.
        /// </summary>
        public static List<PluginPointDeviceLink> GetLinkedDevicesWithName(Guid userId, short pointNamespaceId, short pointNodeId)
        {
            var links = new List<PluginPointDeviceLink>();
            using (var context = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                // Evaluated once before the query, because the principal check cannot be
                // translated to SQL; the captured result enters the query as a plain value.
                var isSecurityAdmin = System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator);

                // The join matches only on namespace, and the Where below adds the node match, so
                // together they pair each link with the node row of its device; a link with no
                // such node row is left out.
                var rows = context.PluginPointDeviceLinks.Join(
                                            context.Nodes, 
                                            link => link.PluginDeviceNamespace_Id, 
                                            node => node.NameSpace_ID, 
                                            (link, node) => new { link, node })
                                        .Where(item => item.link.Namespace_ID == pointNamespaceId
                                                    && item.link.Node_ID == pointNodeId
                                                    && item.link.PluginDeviceNode_Id == item.node.Node_ID
                                                    && (isSecurityAdmin // Security admins see every device
                                                        || !context.GroupFilterHardwares.Join(context.UserGroups, 
                                                            filter => filter.Group_ID, 
                                                            userGroups => userGroups.Group_ID, 
                                                            (filter, userGroups) => new { filter, userGroups })
                                                            .Where(f => item.link.PluginDeviceNamespace_Id == f.filter.NameSpace_ID
                                                                     && item.link.PluginDeviceNode_Id == f.filter.Database_ID
                                                                     && f.userGroups.User_ID == userId
                                                                     && f.filter.ViewPermissionDeny)
                                                                     .Select(f => item.link.PluginDeviceNode_Id).Any())) // Others only see devices none of their groups are denied
                                        .Select(item => new
                                        {
                                            item.link.IsDefault,
                                            item.link.Link_ID,
                                            item.link.Namespace_ID,
                                            item.link.Node_ID,
                                            item.link.PluginDeviceNamespace_Id,
                                            item.link.PluginDeviceNode_Id,
                                            item.node.Name
                                        })
                                        .ToList();

                // The anonymous rows are copied into entity instances through the public
                // constructor and setters; no handlers are attached yet, so no change events fire.
                foreach (var row in rows)
                {
                    links.Add(new PluginPointDeviceLink() 
                    { 
                        IsDefault = row.IsDefault, 
                        Link_ID = row.Link_ID,
                        Namespace_ID = row.Namespace_ID, 
                        Node_ID = row.Node_ID, 
                        PluginDeviceNamespace_Id = row.PluginDeviceNamespace_Id, 
                        PluginDeviceNode_Id = row.PluginDeviceNode_Id, 
                        Name = row.Name 
                    });
                }
            }
            return links;
        }

        /// <summary>
        /// Queries the database again on every get, passing no filter values to the read procedure,
        /// and returns a new list each time.
        /// </summary>
        public static System.Collections.Generic.List<PluginPointDeviceLink> LinkedDevices
        {
            get
            {
                System.Collections.Generic.List<PluginPointDeviceLink> links = null;
                using (PremisysDataContext ctx = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    links = ctx.ID_PluginPointDeviceLinkRead(null, null, null, null, null)
                        .Select(link => new PluginPointDeviceLink(link))
                        .ToList();
                }
                return links;
            }
        }

        public static PluginPointDeviceLink Read(int linkId)
        {
            PluginPointDeviceLink link = null;
            using (PremisysDataContext ctx = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                link = ctx.ID_PluginPointDeviceLinkRead(linkId, null, null, null, null)
                    .Select(l => new PluginPointDeviceLink(l))
                    .FirstOrDefault();
            }
            return link;
        }

        /// <summary>
        /// Loads all links of the point and returns the first whose IsDefault is true, or null if
        /// there is none; for links flagged true, null and false it returns the true one, and if
        /// two are true, the first in procedure order wins.
        /// </summary>
        public static PluginPointDeviceLink ReadDefault(Nullable<short> pointNamespace_ID, short pointNode_ID)
        {
            PluginPointDeviceLink link = null;
            var links = GetLinkedDevices(pointNamespace_ID, pointNode_ID);
            link = links
                .Where(pointDeviceLink => pointDeviceLink.IsDefault == true)
                .FirstOrDefault();
            return link;
        }

        /// <summary>
        /// Copies a stored-procedure result row; the result spells the two device columns with _ID,
        /// while this class uses _Id.
        /// </summary>
        private PluginPointDeviceLink(ID_PluginPointDeviceLinkReadResult spRow)
        {
            this.IsDefault = spRow.IsDefault;
            this.Link_ID = spRow.Link_ID;
            this.Namespace_ID = spRow.Namespace_ID;
            this.Node_ID = spRow.Node_ID;
            this.PluginDeviceNamespace_Id = spRow.PluginDeviceNamespace_ID;
            this.PluginDeviceNode_Id = spRow.PluginDeviceNode_ID;
        }

        /// <summary>
        /// Copies the six mapped values of another link and attaches a device name to the copy.
        /// </summary>
        private PluginPointDeviceLink(PluginPointDeviceLink link, string deviceName)
        {
            this.IsDefault = link.IsDefault;
            this.Link_ID = link.Link_ID;
            this.Namespace_ID = link.Namespace_ID;
            this.Node_ID = link.Node_ID;
            this.PluginDeviceNamespace_Id = link.PluginDeviceNamespace_Id;
            this.PluginDeviceNode_Id = link.PluginDeviceNode_Id;
            this.Name = deviceName;
        }

        /// <summary>
        /// When isLinked is true, the link is created or updated through
        /// ID_PluginPointDeviceLinkCreateUpdate with all given values; when it is false, only
        /// linkId is used and the link is deleted, so the point, device and isDefault arguments are
        /// ignored.
        /// </summary>
        public static void Update(int? linkId, 
            short? pointNamespace_Id, short pointNode_Id, 
            short deviceNamespace_Id, short deviceNode_Id, bool isLinked, bool isDefault)
        {
            using (PremisysDataContext ctx = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                if (isLinked)
                {
                    ctx.ID_PluginPointDeviceLinkCreateUpdate(linkId, 
                        pointNamespace_Id, pointNode_Id, 
                        deviceNamespace_Id, deviceNode_Id, isDefault);
                }
                else
                {
                    ctx.ID_PluginPointDeviceLinkDelete(linkId);
                }
            }
        }

		/// <summary>
		/// Needed by LINQ to SQL when it materializes rows, and by the object initializer in
		/// GetLinkedDevicesWithName.
		/// </summary>
		public PluginPointDeviceLink()
		{
		}

		/// <summary>
		/// Identity primary key generated by the database; AutoSync.OnInsert makes a context read
		/// the new value back after an insert, replacing a new object's 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Link_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int Link_ID
		{
			get
			{
				return this._Link_ID;
			}
			set
			{
				// Setters raise events only on a real change, so assigning the same value again is
				// silent.
				if ((this._Link_ID != value))
				{
                    // Changing is raised before the field is written so that a tracking context
                    // can still record the old value.
                    SendPropertyChanging();
					this._Link_ID = value;
					this.SendPropertyChanged("Link_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Namespace_ID", DbType="SmallInt NOT NULL")]
		public short Namespace_ID
		{
			get
			{
				return this._Namespace_ID;
			}
			set
			{
				if ((this._Namespace_ID != value))
				{
                    SendPropertyChanging();
					this._Namespace_ID = value;
					this.SendPropertyChanged("Namespace_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
		public short Node_ID
		{
			get
			{
				return this._Node_ID;
			}
			set
			{
				if ((this._Node_ID != value))
				{
                    SendPropertyChanging();
					this._Node_ID = value;
					this.SendPropertyChanged("Node_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PluginDeviceNamespace_Id", DbType="SmallInt NOT NULL")]
		public short PluginDeviceNamespace_Id
		{
			get
			{
				return this._PluginDeviceNamespace_Id;
			}
			set
			{
				if ((this._PluginDeviceNamespace_Id != value))
				{
                    SendPropertyChanging();
					this._PluginDeviceNamespace_Id = value;
					this.SendPropertyChanged("PluginDeviceNamespace_Id");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PluginDeviceNode_Id", DbType="SmallInt NOT NULL")]
		public short PluginDeviceNode_Id
		{
			get
			{
				return this._PluginDeviceNode_Id;
			}
			set
			{
				if ((this._PluginDeviceNode_Id != value))
				{
                    SendPropertyChanging();
					this._PluginDeviceNode_Id = value;
					this.SendPropertyChanged("PluginDeviceNode_Id");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsDefault", DbType="Bit")]
		public System.Nullable<bool> IsDefault
		{
			get
			{
				return this._IsDefault;
			}
			set
			{
				// Lifted comparison, so moving between null and false counts as a change and
				// raises both events.
				if ((this._IsDefault != value))
				{
                    SendPropertyChanging();
					this._IsDefault = value;
					this.SendPropertyChanged("IsDefault");
				}
			}
		}
        public event PropertyChangingEventHandler PropertyChanging;
        public event PropertyChangedEventHandler PropertyChanged;
        protected virtual void SendPropertyChanging()
        {
            // The delegate is copied to a local before the null check, so a handler removed on
            // another thread between the check and the call cannot cause a null invocation.
            PropertyChangingEventHandler handler = this.PropertyChanging;
            if ((handler != null))
            {
                handler(this, emptyChangingEventArgs);
            }
        }
        /// <summary>
        /// Unlike the changing event, the changed event names the property that was set.
        /// </summary>
        protected virtual void SendPropertyChanged(String propertyName)
        {
            PropertyChangedEventHandler handler = this.PropertyChanged;
            if ((handler != null))
            {
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }
	}
}
#pragma warning restore 1591
