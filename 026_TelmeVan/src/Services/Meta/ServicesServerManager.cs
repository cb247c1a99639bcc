/*
 * Top-level manager for ServicesServer records. It holds the loaded servers, supplies stored
 * procedure names and parameters to the unparented base manager, and offers lookups by host and by
 * services name. LoadAll walks the server table of a ServicesMetaDataSetHelper and passes each
 * row, with the related tables and managers, to the ServicesServer constructor, which builds the
 * server's children. Delete clears a server's channels and services before removing the server
 * itself.
 */
#pragma warning disable 1591

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Collections.Generic;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Services.Meta
{
	public class ServicesServerManager : ServicesUnparentedMetaManagerBase, IEnumerable<ServicesServer>
	{
		#region Fields

		/// <summary>
		/// Contains only servers created or loaded here. Servers returned by Get are not added, so
		/// host and URL lookups never see them.
		/// </summary>
		private List<ServicesServer> _members;

		#endregion

		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="metaContext">The metadata context
		/// associated with this manager.</param>
		public ServicesServerManager(IServicesMetaContext metaContext)
			: base(metaContext)
		{
			_members = new List<ServicesServer>();
		}

		#endregion

		#region Properties

		#region Save

		public void Save(ServicesServer server)
		{
			base.Save(server);
		}

		#endregion

		#region CreateUnsaved

		/// <summary>
		/// CreateUnsaved
		/// </summary>
		/// <returns>Brand new, unsaved ServicesServer object.</returns>
		public ServicesServer CreateUnsaved()
		{
			// Added to the list before any save, so host lookups can return a server that has no
			// database key yet.
			ServicesServer server = new ServicesServer(Context);
			server.Manager = this;
			_members.Add(server);
			return server;
		}
    
		public override ServicesMetaMemberBase CreateUnsavedBase()
		{
			return this.CreateUnsaved();
		}

		protected override string Create_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerCreate";
			}
		}

		protected override string Create_StoredProcedurePrimaryKeyName
		{
			get
			{
				return "@ServicesServer_ID";
			}
		}

		protected override void Create_AddParameters(ServicesMetaMemberBase metaBase, SqlCommand command)
		{
			ServicesServer server = (ServicesServer)metaBase;
    
			// Add in the output parameter

			SqlParameter parameterOutput = new SqlParameter("@ServicesServer_ID", SqlDbType.Int);
			// The output direction lets the create procedure return the new key under the name
			// given by Create_StoredProcedurePrimaryKeyName.
			parameterOutput.Direction = ParameterDirection.Output;
			command.Parameters.Add(parameterOutput);

			// Add in the parameters used by both create and update
            CreateUpdate_AddCommonParameters(server, command);
		}

		#endregion

		#region Update

		protected override string Update_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerUpdate";
			}
		}

		protected override ServicesMetaMemberBase Instantiate(SqlDataReader reader)
		{
			return new ServicesServer(Context, reader);
		}

		protected override void Update_AddParameters(ServicesMetaMemberBase metaBase, SqlCommand command)
		{
			ServicesServer server = (ServicesServer)metaBase;

			// Add the primary key
			SqlParamHelper.SetInt(command, server.ServicesServer_ID, "@ServicesServer_ID", SqlDbType.Int);

			// Add in the parameters used by both create and update
			CreateUpdate_AddCommonParameters(server, command);
		}

		#endregion

		#region Common Code

		/// <summary>
		/// Only Host and Description are sent. The key comes from the output parameter on create,
		/// or from Update_AddParameters on update.
		/// </summary>
		private static void CreateUpdate_AddCommonParameters(ServicesServer server, SqlCommand command)
		{
			SqlParamHelper.SetString(command, server.Host, "@Host", SqlDbType.NVarChar);
			SqlParamHelper.SetString(command, server.Description, "@Description", SqlDbType.NVarChar);
		}

		#endregion

		#region Load/LoadAll

		public void LoadAll(
			ServicesMetaDataSetHelper ds, ServicesSpecManager servicesSpecManager,
			ServicesChannelTypeManager channelTypeManager)
		{
			// Every server row is loaded, with no filter. Servers are appended, so calling LoadAll
			// twice duplicates them.
			foreach (DataRow serverRow in ds.ServerTable.Rows)
			{
				ServicesServer server = new ServicesServer(
					Context,
					serverRow,
					ds.ServerServicesTable,
					servicesSpecManager,
					ds.ServerChannelTable,
					channelTypeManager,
					ds.ServicesConstructorArgTable);
				server.Manager = this;
				_members.Add(server);
			}
		}

		public ServicesServer Get(int primaryKey)
		{
			return (ServicesServer)this.Load(primaryKey);
		}

		protected override string Load_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerRead";
			}
		}

		protected override void Load_AddParameters(SqlCommand command, int primaryKey)
		{
			SqlParamHelper.SetInt(command, primaryKey, "@ServicesServer_ID", SqlDbType.Int);
		}

		#endregion

		#region Delete

		public void Delete(ServicesServer server)
		{
			// Channels and then services are deleted before base.Delete removes the server row, so
			// no child rows that point at this server key are left behind.
			server.DeleteAllChannels();
			server.DeleteAllServices();
			base.Delete(server);
			_members.Remove(server);
		}

		protected override string Delete_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerDelete";
			}
		}

		protected override void Delete_AddParameters(ServicesMetaMemberBase services, SqlCommand command)
		{
			SqlParamHelper.SetInt(command, services.PrimaryKey, "@ServicesServer_ID", SqlDbType.Int);
		}

		#endregion


		public int MemberCount
		{
			get
			{
				return _members.Count;
			}
		}

		#endregion

		#region IEnumerable<ServicesServer> Members

		IEnumerator<ServicesServer> IEnumerable<ServicesServer>.GetEnumerator()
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

		/// <summary>
		/// Compares case-insensitively, so "HOST1" matches "host1". Returns the first match in list
		/// order, or null when no server matches.
		/// </summary>
		public ServicesServer GetServicesServer(string host)
		{
			foreach (ServicesServer server in this)
			{
				if (0 == String.Compare(server.Host, host, true))
				{
					return server;
				}
			}
			return null;
		}

		/// <summary>
		/// Every listed server appends into the same list, so the results keep server order. If
		/// nothing matches, an empty list is returned.
		/// </summary>
		public List<ServicesUrl> GetServicesUrl(string servicesName)
		{
			List<ServicesUrl> urlList = new List<ServicesUrl>();
			foreach (ServicesServer server in this)
			{
				server.CollectServicesUrls(urlList, servicesName);
			}
			return urlList;
		}
	}
}

#pragma warning restore 1591
