/*
 * Keeps the in-memory list of channels for one parent ServicesServer. It supplies the stored
 * procedure names and SqlCommand parameters that the base manager uses to create, read, update and
 * delete them. Channels join the list through CreateUnsaved or LoadAllForParent, which filters a
 * preloaded DataTable by server ID, and leave it through Delete. Create and update share
 * CreateUpdate_AddCommonParameters: create adds an output key parameter, update adds the existing
 * key. GetRemotingChannelProperties maps every listed channel to remoting settings.
 */
#pragma warning disable 1591

using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Runtime.Remoting;
using System.ComponentModel;

namespace TelmeVan.Services.Meta
{
	public class ServicesServerChannelManager : ServicesParentedMetaManagerBase, IEnumerable<ServicesServerChannel>
	{
		#region Fields

		/// <summary>
		/// Contains only channels created or loaded through this manager. Objects returned by Get
		/// are not added, so they do not appear in enumeration, MemberCount or DeleteAll.
		/// </summary>
		private List<ServicesServerChannel> _members;

		#endregion

		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="context"></param>
		public ServicesServerChannelManager(IServicesMetaContext context) : base(context)
		{
			_members = new List<ServicesServerChannel>();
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

		public void Save(ServicesServerChannel channel)
		{
			base.Save(channel);
		}

		#endregion

		#region Create

		/// <summary>
		/// CreateUnsaved
		/// </summary>
		public ServicesServerChannel CreateUnsaved()
		{
			// Parent must already be set, because the server key is copied from Parent.PrimaryKey;
			// a null Parent throws here.
			ServicesServerChannel serviceChannel = new ServicesServerChannel(Context);
			serviceChannel.Manager = this;
			serviceChannel.ServicesServer_ID = this.Parent.PrimaryKey;
			// The channel joins the list before any save, so enumeration, remoting properties and
			// DeleteAll include unsaved channels.
			_members.Add(serviceChannel);
			return serviceChannel;
		}
    
		public override ServicesMetaMemberBase CreateUnsavedBase()
		{
			return this.CreateUnsaved();
		}

		protected override string Create_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerChannelCreate";
			}
		}

		protected override string Create_StoredProcedurePrimaryKeyName
		{
			get
			{
				// Must equal the output parameter name added in Create_AddParameters so that the
				// key returned by the create procedure can be matched.
				return "@ServicesServerChannel_ID";
			}
		}

		protected override void Create_AddParameters(ServicesMetaMemberBase metaBase, SqlCommand command)
		{
			ServicesServerChannel channel = (ServicesServerChannel)metaBase;
    
			// Add in the output parameter

			SqlParameter parameterOutput = new SqlParameter("@ServicesServerChannel_ID", SqlDbType.Int);
			// The output direction lets the create procedure return the new row key in this
			// parameter.
			parameterOutput.Direction = ParameterDirection.Output;
			command.Parameters.Add(parameterOutput);

			// Add in the parameters used by both create and update
            CreateUpdate_AddCommonParameters(channel, command);
		}

		#endregion

		#region Update

		protected override string Update_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerChannelUpdate";
			}
		}

		/// <summary>
		/// Builds the channel from the reader only. It does not set Manager or resolve the channel
		/// type, so a channel from Get needs Manager assigned before Save or Delete.
		/// </summary>
		protected override ServicesMetaMemberBase Instantiate(SqlDataReader reader)
		{
			return new ServicesServerChannel(Context, reader);
		}

		protected override void Update_AddParameters(ServicesMetaMemberBase metaBase, SqlCommand command)
		{
			ServicesServerChannel channel = (ServicesServerChannel)metaBase;

			// Add the primary key
			SqlParamHelper.SetInt(command, channel.ServicesServerChannel_ID, "@ServicesServerChannel_ID", SqlDbType.Int);

			// Add in the parameters used by both create and update
			CreateUpdate_AddCommonParameters(channel, command);
		}

		#endregion
		#region Common Code

		private static void CreateUpdate_AddCommonParameters(ServicesServerChannel channel, SqlCommand command)
		{
			SqlParamHelper.SetInt(command, channel.ServicesServer_ID, "@ServicesServer_ID", SqlDbType.Int);
			SqlParamHelper.SetInt(command, channel.ServicesChannelType_ID, "@ServicesChannelType_ID", SqlDbType.Int);
			SqlParamHelper.SetString(command, channel.Name, "@Name", SqlDbType.NVarChar);
			SqlParamHelper.SetInt(command, channel.Port, "@Port", SqlDbType.Int);
			SqlParamHelper.SetInt(command, channel.ConnectTimeout_millisec, "@ConnectionTimeout_millisec", SqlDbType.Int);
			SqlParamHelper.SetInt(command, channel.InvocationTimeout_millisec, "@InvocationTimeout_millisec", SqlDbType.Int);

			SqlParamHelper.SetInt(command, channel.ClosePersistentConnectionAfterInactivity_millisec, "@ClosePersistentConnectionAfterInactivity_millisec", SqlDbType.Int);
			SqlParamHelper.SetInt(command, channel.PersistentConnectionSendPingAfterInactivity_millisec, "@PersistentConnectionSendPingAfterInactivity_millisec", SqlDbType.Int);

			SqlParamHelper.SetInt(command, channel.ReconnectionTries, "@ReconnectionTries", SqlDbType.Int);
			SqlParamHelper.SetInt(command, channel.SleepBetweenReconnections_millisec, "@SleepBetweenReconnections_millisec", SqlDbType.Int);
			SqlParamHelper.SetInt(command, channel.MaxTimeSpanToReconnect_millisec, "@MaxTimeSpanToReconnect_millisec", SqlDbType.Int);

		}
		#endregion
		#region Load/LoadAll
		[Localizable(false)]
		public void LoadAllForParent(
			int serverID, DataTable serverChannelTable, ServicesChannelTypeManager channelTypeManager)
		{
			// Example: serverID 7 gives the DataTable filter "ServicesServer_ID = 7".
			string filter = "ServicesServer_ID = " + serverID.ToString();
			DataRow[] rows = serverChannelTable.Select(filter);
			// Rows are appended to whatever is already listed, so loading the same server twice
			// puts its channels in the list twice.
			foreach (DataRow row in rows)
			{
				ServicesServerChannel serverChannel =
					new ServicesServerChannel(this.Context, row, channelTypeManager);
				serverChannel.Manager = this;
				_members.Add(serverChannel);
			}
		}

		public ServicesServerChannel Get(int primaryKey)
		{
			return (ServicesServerChannel)this.Load(primaryKey);
		}

		protected override string Load_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerChannelRead";
			}
		}

		protected override void Load_AddParameters(SqlCommand command, int primaryKey)
		{
			SqlParamHelper.SetInt(command, primaryKey, "@ServicesServerChannel_ID", SqlDbType.Int);
		}
		#endregion

		#region Delete

		public void Delete(ServicesServerChannel channel)
		{
			// The list entry is removed only after base.Delete returns. If the database delete
			// throws, the channel stays listed.
			base.Delete(channel);
			_members.Remove(channel);
		}

		public void DeleteAll()
		{
			// Walks backwards because each Delete removes an entry from _members. With 3 members
			// it deletes index 2, then 1, then 0, so no entry is skipped.
			for (int index = MemberCount - 1; index > -1; index--)
			{
				this.Delete(_members[index]);
			}
		}

		protected override string Delete_StoredProcedureName
		{
			get
			{
				return "ID_ServicesServerChannelDelete";
			}
		}

		protected override void Delete_AddParameters(ServicesMetaMemberBase services, SqlCommand command)
		{
			SqlParamHelper.SetInt(command, services.PrimaryKey, "@ServicesServerChannel_ID", SqlDbType.Int);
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

		#region IEnumerable<ServicesServerChannel> Members

		IEnumerator<ServicesServerChannel> IEnumerable<ServicesServerChannel>.GetEnumerator()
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
		/// Returns one properties object per listed channel, in list order; with no channels the
		/// list is empty. Each channel's ChannelType must be set.
		/// </summary>
		public List<RemotingChannelProperties> GetRemotingChannelProperties(
			bool setPort /* should we set the port to the specified port */,
			string channelNamePrefix)
		{
			List<RemotingChannelProperties> properties = new List<RemotingChannelProperties>();
			foreach (ServicesServerChannel channel in this)
			{
				properties.Add(channel.GetRemotingChannelProperties(setPort, channelNamePrefix));
			}
			return properties;
		}
	}
}

#pragma warning restore 1591
