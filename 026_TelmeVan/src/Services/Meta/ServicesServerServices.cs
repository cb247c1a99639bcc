/*
 * Records that a ServicesSpec is hosted on a server, with an enabled flag, and owns a
 * ServicesConstructorArgManager for that pairing's constructor arguments. Every constructor
 * creates the argument manager with this object as its parent. The DataRow constructor also looks
 * up the spec through a ServicesSpecManager and loads the matching argument rows from a preloaded
 * table. Save and Delete go to ServicesServerServicesManager, whose Delete clears the arguments
 * first through DeleteAllConstructrArgs.
 */
#pragma warning disable 1591

using System;

using TelmeVan.Collections.Generic;
using System.Data.SqlClient;
using Idc = TelmeVan;
using System.Data;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Services.Meta
{
	public class ServicesServerServices : ServicesParentedMetaMemberBase
	{
		#region Fields

		// Unique identifier
		private int _servicesServerServices_ID;

		// Foreign key fields (non-instance)
		private int _servicesSpec_ID;
		private int _servicesServer_ID;

		// Foreign key associated objects
		private ServicesSpec _servicesSpec;

		// Data access members. Don't forget to initialize these
		// members in the explicit constructor.
		private bool _isEnabled;

		/// <summary>
		/// Created in every constructor, so ConstructorArgManager is never null after construction.
		/// </summary>
		private ServicesConstructorArgManager _argManager;

		#endregion

		#region Constructors

		/// <summary>
		/// The first int argument becomes this record's primary key field. The spec object is not
		/// set here, only its ID.
		/// </summary>
		public ServicesServerServices(
			IServicesMetaContext context, int servicesChannelType_ID, int servicesSpecID,
			int servicesServerID, bool enabled) : base(context)
		{
			_servicesServerServices_ID = servicesChannelType_ID;
			_servicesSpec_ID = servicesSpecID;
			_servicesServer_ID = servicesServerID;
			_isEnabled = enabled;

			_argManager = new ServicesConstructorArgManager(context);
			_argManager.Parent = this;
		}

		/// <summary>
		/// Unsaved record: all three keys are -1 and the record starts enabled.
		/// </summary>
		public ServicesServerServices(IServicesMetaContext context)
			: this(context, -1, -1, -1, true)
		{
		}

		/// <summary>
		/// Reader path: no spec is looked up and no arguments are loaded, so the argument manager
		/// starts empty.
		/// </summary>
		public ServicesServerServices(
			IServicesMetaContext context, SqlDataReader reader) : base(context)
		{
			SetState(reader);

			_argManager = new ServicesConstructorArgManager(context);
			_argManager.Parent = this;
		}

		public ServicesServerServices(
			IServicesMetaContext context, DataRow row, ServicesSpecManager manager,
			DataTable constructorArgTable) : base(context)
		{
			SetState(row);
			SetAssociations(manager);
			_argManager = new ServicesConstructorArgManager(context);
			_argManager.Parent = this;
			// Must run after SetState, because PrimaryKey is the filter value for the argument
			// rows. Before SetState it would still be 0.
			_argManager.LoadAllForParent(context, PrimaryKey, constructorArgTable);
		}

		#endregion

		#region Properties

		public ServicesServerServicesManager Manager
		{
			get
			{
				return (ServicesServerServicesManager)base.Manager;
			}
			
			set
			{
				base.Manager = value;
			}
		}

		public new ServicesServerServices Parent
		{
			get
			{
				return (ServicesServerServices)base.Parent;
			}
		}

		public int ServicesServerServices_ID
		{
			get { return _servicesServerServices_ID; }
		}

		public int ServicesSpec_ID
		{
			get
			{
				return _servicesSpec_ID;
			}
			set
			{
				_servicesSpec_ID = value;
			}
		}

		/// <summary>
		/// Null until SetSpec receives a non-null spec, which for a DataRow happens through
		/// SetAssociations.
		/// </summary>
		public ServicesSpec ServicesSpec
		{
			get
			{
				return _servicesSpec;
			}
		}

		public int ServicesServer_ID
		{
			get { return _servicesServer_ID; }
			set { _servicesServer_ID = value; }
		}

		public bool IsEnabled
		{
			get { return _isEnabled; }
			set { _isEnabled = value; }
		}

		public ServicesConstructorArgManager ConstructorArgManager
		{
			get
			{
				return _argManager;
			}
		}

		#endregion

		#region ServicesMetaMemberBase overrides

		/// <summary>
		/// Example: key 5 and enabled gives "ServerServices: ID=5 True".
		/// </summary>
		public override string Caption
		{
			get 
			{
				return String.Format(
					"ServerServices: ID={0} {1}",
					this.PrimaryKey,
					this.IsEnabled);
			}
		}

		#endregion

		#region Private methods

		private void SetAssociations(ServicesSpecManager manager)
		{
			this.SetSpec(manager.GetLoadedServices(ServicesSpec_ID));
		}

		/// <summary>
		/// A null spec is ignored, leaving both the object and ServicesSpec_ID unchanged.
		/// </summary>
		public void SetSpec(ServicesSpec spec)
		{
			if (null != spec)
			{
				_servicesSpec = spec;
				_servicesSpec_ID = spec.ServicesSpec_ID;
			}
		}

		#endregion

		#region Public methods forwarded to ServicesServerServices_Manager object

		public override void Save()
		{
			this.AssertManager();
			this.Manager.Save(this);
        }

		public override void Delete()
		{
			this.AssertManager();
			this.Manager.Delete(this);
		}

		#endregion

		#region Add/Update/Remove Children

		/// <summary>
		/// Deletes every argument through the argument manager; the manager's Delete calls this
		/// before removing the record itself.
		/// </summary>
		public void DeleteAllConstructrArgs()
		{
			_argManager.DeleteAll();
		}

		#endregion

		#region Internal methods

		/// <summary>
		/// Gets the primary key.
		/// </summary>
		public override int PrimaryKey
		{
			get
			{
				return this.ServicesServerServices_ID;
			}
		}

		/// <summary>
		/// Sets the primary key after a successful save.
		/// </summary>
		/// <param name="key">The key.</param>
		public override void SetPrimaryKeyFromSave(int key)
		{
			// Called after a create so the argument manager's parent and later updates see the
			// real key instead of -1.
			_servicesServerServices_ID = key;
		}

		#endregion

		#region Protected methods

		/// <summary>
		/// Sets the state.
		/// </summary>
		/// <param name="provider">The provider.</param>
		protected override void SetState(IIndexibleValue_get<string, object> provider)
		{
			_servicesServerServices_ID = SqlParamHelper.GetInt(provider["ServicesServerServices_ID"]);
			_servicesServer_ID = SqlParamHelper.GetInt(provider["ServicesServerServices_ID"]);
			_servicesSpec_ID = SqlParamHelper.GetInt(provider["ServicesSpec_ID"]);
			// _servicesServer_ID takes its final value here from the ServicesServer_ID column.
			_servicesServer_ID = SqlParamHelper.GetInt(provider["ServicesServer_ID"]);
			_isEnabled = SqlParamHelper.GetBool(provider["Enabled"], true);
		}
		#endregion
	}
}

#pragma warning restore 1591
