/*
 * Keeps the list of spec-to-server records for one parent ServicesServer. It supplies the stored
 * procedure names and parameters the base manager needs for create, read, update and delete.
 * Records join the list through CreateUnsaved or through LoadAllForParent, which filters a
 * preloaded table by server ID and loads each record's constructor arguments. Delete removes the
 * arguments before the record, and GetLoadedServices finds a listed record by key without going to
 * the database.
 */
#pragma warning disable 1591

using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using TelmeVan.Data.SqlClient;
using System.ComponentModel;
using TelmeVan.Runtime.Remoting;

namespace TelmeVan.Services.Meta
{
	public class ServicesServerServicesManager : ServicesParentedMetaManagerBase, IEnumerable<ServicesServerServices>
	{
		#region Fields

		/// <summary>
		/// Contains only records created or loaded here. Records returned by Get are not added, so
		/// GetLoadedServices cannot find them.
		/// </summary>
		private List<ServicesServerServices> _members;

		#endregion

		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="metaContext">The metadata context associated with this manager.</param>
		public ServicesServerServicesManager(IServicesMetaContext metaContext) : base(metaContext)
		{
			_members = new List<ServicesServerServices>();
		}

		#endregion

		#region Properties

		public new ServicesServer Parent
		{
			get
			{
				return (ServicesServer)base.Parent;
			}

			set
			{
				base.Parent = value;
			}
		}

		#region Save

		public void Save(ServicesServerServices server)
		{
			base.Save(server);
		}

		#endregion

		#region Create

		/// <summary>
		/// CreateUnsaved
		/// </summary>
		public ServicesServerServices CreateUnsaved()
		{
			ServicesServerServices services =
				new ServicesServerServices(Context);
			services.Manager = this;
            // Parent must be set before CreateUnsaved is called, because the server key is copied
            // from it.
            services.ServicesServer_ID = this.Parent.PrimaryKey;
            _members.Add(services);
			return services;
		}
    
		public override ServicesMetaMemberBase CreateUnsavedBase()
		{
			return this.CreateUnsaved();
		}

		protected override string Create_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerServicesCreate";
			}
		}

		protected override string Create_StoredProcedurePrimaryKeyName
		{
			get
			{
				return "@ServicesServerServices_ID";
			}
		}

		protected override void Create_AddParameters(ServicesMetaMemberBase metaBase, SqlCommand command)
		{
			ServicesServerServices serverServices = (ServicesServerServices)metaBase;
    
			// Add in the output parameter

			SqlParameter parameterOutput = new SqlParameter("@ServicesServerServices_ID", SqlDbType.Int);
			parameterOutput.Direction = ParameterDirection.Output;
			command.Parameters.Add(parameterOutput);

			// Add in the parameters used by both create and update
            CreateUpdate_AddCommonParameters(serverServices, command);
		}

		#endregion

		#region Update

		protected override string Update_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerServicesUpdate";
			}
		}

		protected override ServicesMetaMemberBase Instantiate(SqlDataReader reader)
		{
			// Unlike the channel manager, this sets Manager on loaded records, so a record from
			// Get can call Save or Delete directly. Its argument manager is still empty.
			ServicesServerServices service = new ServicesServerServices(Context, reader);
			service.Manager = this;
			return service;
		}

		protected override void Update_AddParameters(ServicesMetaMemberBase metaBase, SqlCommand command)
		{
			ServicesServerServices serverServices = (ServicesServerServices)metaBase;

			// Add the primary key
            SqlParamHelper.SetInt(command, serverServices.ServicesServerServices_ID, "@ServicesServerServices_ID", SqlDbType.Int);

			// Add in the parameters used by both create and update
            CreateUpdate_AddCommonParameters(serverServices, command);
		}

		#endregion

		#region Common Code

		/// <summary>
		/// Create and update both send these three parameters; IsEnabled is sent as a Bit.
		/// </summary>
		private static void CreateUpdate_AddCommonParameters(ServicesServerServices serverServices, SqlCommand command)
		{
            SqlParamHelper.SetInt(command, serverServices.ServicesSpec_ID, "@ServicesSpec_ID", SqlDbType.Int);
            SqlParamHelper.SetInt(command, serverServices.ServicesServer_ID, "@ServicesServer_ID", SqlDbType.Int);
            SqlParamHelper.SetBool(command, serverServices.IsEnabled, "@Enabled", SqlDbType.Bit);
		}
		#endregion

		#region Load/LoadAll
		[Localizable(false)]
		public void LoadAllForParent(
			int serverID, DataTable serverServicesTable,
			ServicesSpecManager servicesSpecManager, DataTable constructorArgsTable)
		{
			// Example: serverID 4 selects the rows matching "ServicesServer_ID = 4". Loaded
			// records are appended, so a repeated load duplicates them.
			string filter = "ServicesServer_ID = " + serverID.ToString();
			DataRow[] rows = serverServicesTable.Select(filter);
			foreach (DataRow row in rows)
			{
				ServicesServerServices serverServices =
					new ServicesServerServices(Context, row, servicesSpecManager, constructorArgsTable);
				serverServices.Manager = this;
				_members.Add(serverServices);
			}
		}

		public ServicesServerServices Get(int primaryKey)
		{
			return (ServicesServerServices)this.Load(primaryKey);
		}

		protected override string Load_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerServicesRead";
			}
		}

		protected override void Load_AddParameters(SqlCommand command, int primaryKey)
		{
			SqlParamHelper.SetInt(command, primaryKey, "@ServicesServerServices_ID", SqlDbType.Int);
		}
		#endregion

		#region Delete

		public void Delete(ServicesServerServices services)
		{
			// Arguments are removed first, then the record row, then the list entry. If a database
			// call throws, the later steps do not run.
			services.DeleteAllConstructrArgs();
			base.Delete(services);
			_members.Remove(services);
		}

		public void DeleteAll()
		{
			// Runs from the end because each Delete shrinks _members; going forward would skip
			// every other record.
			for (int index = MemberCount - 1; index > -1; index--)
			{
				this.Delete(_members[index]);
			}
		}

		protected override string Delete_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerServicesDelete";
			}
		}

		protected override void Delete_AddParameters(ServicesMetaMemberBase services, SqlCommand command)
		{
			SqlParamHelper.SetInt(command, services.PrimaryKey, "@ServicesServerServices_ID", SqlDbType.Int);
		}

		#endregion

		public int MemberCount
		{
			get
			{
				return _members.Count;
			}
		}

		/// <summary>
		/// A linear search of the in-memory list only. It returns null if nothing matches. Unsaved
		/// records all have key -1, so searching for -1 returns the first one listed.
		/// </summary>
		public ServicesServerServices GetLoadedServices(int primaryKey)
		{
			foreach (ServicesServerServices services in _members)
			{
				if (services.PrimaryKey == primaryKey)
				{
					return services;
				}
			}
			return null;
		}
		#endregion

		#region IEnumerable<ServicesServerServices> Members

		IEnumerator<ServicesServerServices> IEnumerable<ServicesServerServices>.GetEnumerator()
		{
			return _members.GetEnumerator();
		}

		#endregion

		#region IEnumerable Members

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return _members.GetEnumerator();
		}

		#endregion
	}
}

#pragma warning restore 1591
