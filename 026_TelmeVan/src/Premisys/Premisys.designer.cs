#pragma warning disable 1591

using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;

namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.GlobalAction")]
	public class GlobalAction : AccessUIBase, System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	{
		
		private static System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new System.ComponentModel.PropertyChangingEventArgs(String.Empty);

		private const short _namespaceId = 123;

		private short _GlobalAction_ID;

		private System.Nullable<short> _Namespace_ID;

		private System.Nullable<short> _SCPActionType_ID;

		private short _SCP_ID;

		private System.Nullable<int> _Argument1;

		private System.Nullable<int> _Argument2;

		private System.Nullable<int> _Argument3;

		private System.Nullable<int> _Argument4;

		private System.Nullable<int> _Argument5;

		private System.Nullable<int> _Argument6;

		private System.Nullable<int> _Argument7;

		private System.Nullable<int> _Argument8;

		private string _StringArgument;

		private System.Nullable<bool> _IsControllerSelectionAutomatic;

		private EntitySet<GlobalActionController> _GlobalActionControllers;

		private EntitySet<GlobalActionGroupAction> _GlobalActionGroupActions;

		public override short NamespaceId
		{
			get { return _namespaceId; }
		}

		public override short Id
		{
			get { return this.GlobalAction_ID; }
		}

        public static GlobalAction Read(short globalActionId) {
            GlobalAction item = null;
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                item = (from ga in db.GlobalActions
                        where ga.GlobalAction_ID == globalActionId
                        select ga).FirstOrDefault();
            }
            return item;
        }

        public static List<GlobalAction> Enumerate() {
            List<GlobalAction> items = null;
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                items = db.GlobalActions.ToList();
            }
            return items;
        }

		public GlobalAction()
		{
			_GlobalActionControllers = new EntitySet<GlobalActionController>(new Action<GlobalActionController>(this.attach_GlobalActionControllers), new Action<GlobalActionController>(this.detach_GlobalActionControllers));
			_GlobalActionGroupActions = new EntitySet<GlobalActionGroupAction>(new Action<GlobalActionGroupAction>(this.attach_GlobalActionGroupActions), new Action<GlobalActionGroupAction>(this.detach_GlobalActionGroupActions));
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GlobalAction_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short GlobalAction_ID
		{
			get
			{
				return this._GlobalAction_ID;
			}
			set
			{
				if ((this._GlobalAction_ID != value))
				{
					this.SendPropertyChanging();
					this._GlobalAction_ID = value;
					this.SendPropertyChanged("GlobalAction_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Namespace_ID", DbType="SmallInt")]
		public System.Nullable<short> Namespace_ID
		{
			get
			{
				return this._Namespace_ID;
			}
			set
			{
				if ((this._Namespace_ID != value))
				{
					this.SendPropertyChanging();
					this._Namespace_ID = value;
					this.SendPropertyChanged("Namespace_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPActionType_ID", DbType="SmallInt")]
		public System.Nullable<short> SCPActionType_ID
		{
			get
			{
				return this._SCPActionType_ID;
			}
			set
			{
				if ((this._SCPActionType_ID != value))
				{
					this.SendPropertyChanging();
					this._SCPActionType_ID = value;
					this.SendPropertyChanged("SCPActionType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument1", DbType="Int")]
		public System.Nullable<int> Argument1
		{
			get
			{
				return this._Argument1;
			}
			set
			{
				if ((this._Argument1 != value))
				{
					this.SendPropertyChanging();
					this._Argument1 = value;
					this.SendPropertyChanged("Argument1");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument2", DbType="Int")]
		public System.Nullable<int> Argument2
		{
			get
			{
				return this._Argument2;
			}
			set
			{
				if ((this._Argument2 != value))
				{
					this.SendPropertyChanging();
					this._Argument2 = value;
					this.SendPropertyChanged("Argument2");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument3", DbType="Int")]
		public System.Nullable<int> Argument3
		{
			get
			{
				return this._Argument3;
			}
			set
			{
				if ((this._Argument3 != value))
				{
					this.SendPropertyChanging();
					this._Argument3 = value;
					this.SendPropertyChanged("Argument3");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument4", DbType="Int")]
		public System.Nullable<int> Argument4
		{
			get
			{
				return this._Argument4;
			}
			set
			{
				if ((this._Argument4 != value))
				{
					this.SendPropertyChanging();
					this._Argument4 = value;
					this.SendPropertyChanged("Argument4");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument5", DbType="Int")]
		public System.Nullable<int> Argument5
		{
			get
			{
				return this._Argument5;
			}
			set
			{
				if ((this._Argument5 != value))
				{
					this.SendPropertyChanging();
					this._Argument5 = value;
					this.SendPropertyChanged("Argument5");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument6", DbType="Int")]
		public System.Nullable<int> Argument6
		{
			get
			{
				return this._Argument6;
			}
			set
			{
				if ((this._Argument6 != value))
				{
					this.SendPropertyChanging();
					this._Argument6 = value;
					this.SendPropertyChanged("Argument6");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument7", DbType="Int")]
		public System.Nullable<int> Argument7
		{
			get
			{
				return this._Argument7;
			}
			set
			{
				if ((this._Argument7 != value))
				{
					this.SendPropertyChanging();
					this._Argument7 = value;
					this.SendPropertyChanged("Argument7");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument8", DbType="Int")]
		public System.Nullable<int> Argument8
		{
			get
			{
				return this._Argument8;
			}
			set
			{
				if ((this._Argument8 != value))
				{
					this.SendPropertyChanging();
					this._Argument8 = value;
					this.SendPropertyChanged("Argument8");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StringArgument", DbType="NVarChar(4000)")]
		public string StringArgument
		{
			get
			{
				return this._StringArgument;
			}
			set
			{
				if ((this._StringArgument != value))
				{
					this.SendPropertyChanging();
					this._StringArgument = value;
					this.SendPropertyChanged("StringArgument");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsControllerSelectionAutomatic", DbType="Bit")]
		public System.Nullable<bool> IsControllerSelectionAutomatic
		{
			get
			{
				return this._IsControllerSelectionAutomatic;
			}
			set
			{
				if ((this._IsControllerSelectionAutomatic != value))
				{
					this.SendPropertyChanging();
					this._IsControllerSelectionAutomatic = value;
					this.SendPropertyChanged("IsControllerSelectionAutomatic");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalAction_GlobalActionController", Storage="_GlobalActionControllers", ThisKey="GlobalAction_ID", OtherKey="GlobalAction_ID")]
		public EntitySet<GlobalActionController> GlobalActionControllers
		{
			get
			{
				return this._GlobalActionControllers;
			}
			set
			{
				this._GlobalActionControllers.Assign(value);
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalAction_GlobalActionGroupAction", Storage="_GlobalActionGroupActions", ThisKey="GlobalAction_ID", OtherKey="GlobalAction_ID")]
		public EntitySet<GlobalActionGroupAction> GlobalActionGroupActions
		{
			get
			{
				return this._GlobalActionGroupActions;
			}
			set
			{
				this._GlobalActionGroupActions.Assign(value);
			}
		}
		
		public event System.ComponentModel.PropertyChangingEventHandler PropertyChanging;
		
		public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
		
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
				this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}
		
		private void attach_GlobalActionControllers(GlobalActionController entity)
		{
			this.SendPropertyChanging();
			entity.GlobalAction = this;
		}
		
		private void detach_GlobalActionControllers(GlobalActionController entity)
		{
			this.SendPropertyChanging();
			entity.GlobalAction = null;
		}
		
		private void attach_GlobalActionGroupActions(GlobalActionGroupAction entity)
		{
			this.SendPropertyChanging();
			entity.GlobalAction = this;
		}
		
		private void detach_GlobalActionGroupActions(GlobalActionGroupAction entity)
		{
			this.SendPropertyChanging();
			entity.GlobalAction = null;
		}
	}

    [Table(Name="dbo.GlobalActionGroup")]
	public class GlobalActionGroup : AccessUIBase, System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	{
		
		private static System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new System.ComponentModel.PropertyChangingEventArgs(String.Empty);

        private const short _namespaceId = 121;

		private short _GlobalActionGroup_ID;

		private bool _IsCrossController;

		private System.Nullable<short> _ScpId;

		private bool _IsEnabled;

		private EntitySet<GlobalProcedureActionGroup> _GlobalProcedureActionGroups;

        private EntitySet<GlobalActionGroupAction> _GlobalActionGroupActions;

        private EntitySet<GlobalTrigger> _GlobalTriggers;

		public override short NamespaceId
		{
			get { return _namespaceId; }
		}

		public override short Id
		{
			get { return this.GlobalActionGroup_ID; }
		}

        public static GlobalActionGroup Read(short globalActionGroupId) {
            GlobalActionGroup item = null;
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                item = (from gag in db.GlobalActionGroups
                        where gag.GlobalActionGroup_ID == globalActionGroupId
                        select gag).FirstOrDefault();
            }
            return item;
        }

        public static List<GlobalActionGroup> Enumerate() {
            List<GlobalActionGroup> items = null;
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                items = db.GlobalActionGroups.ToList();
            }
            return items;
        }

        public List<GlobalAction> Actions
        {
            get
            {
                List<GlobalAction> items = null;
                using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    items = (from globalgroup in db.GlobalActionGroups
                             join actions in db.GlobalActionGroupActions on globalgroup.GlobalActionGroup_ID equals actions.GlobalActionGroup_ID
                             join action in db.GlobalActions on actions.GlobalAction_ID equals action.GlobalAction_ID
                             where globalgroup.GlobalActionGroup_ID == this.GlobalActionGroup_ID
                             select action).ToList();
                }
                return items;
            }
        }

		public GlobalActionGroup()
		{
			this._GlobalProcedureActionGroups = new EntitySet<GlobalProcedureActionGroup>(new Action<GlobalProcedureActionGroup>(this.attach_GlobalProcedureActionGroups), new Action<GlobalProcedureActionGroup>(this.detach_GlobalProcedureActionGroups));
			this._GlobalActionGroupActions = new EntitySet<GlobalActionGroupAction>(new Action<GlobalActionGroupAction>(this.attach_GlobalActionGroupActions), new Action<GlobalActionGroupAction>(this.detach_GlobalActionGroupActions));
			this._GlobalTriggers = new EntitySet<GlobalTrigger>(new Action<GlobalTrigger>(this.attach_GlobalTriggers), new Action<GlobalTrigger>(this.detach_GlobalTriggers));
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GlobalActionGroup_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short GlobalActionGroup_ID
		{
			get
			{
				return this._GlobalActionGroup_ID;
			}
			set
			{
				if ((this._GlobalActionGroup_ID != value))
				{
					this.SendPropertyChanging();
					this._GlobalActionGroup_ID = value;
					this.SendPropertyChanged("GlobalActionGroup_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsCrossController", DbType="Bit NOT NULL")]
		public bool IsCrossController
		{
			get
			{
				return this._IsCrossController;
			}
			set
			{
				if ((this._IsCrossController != value))
				{
					this.SendPropertyChanging();
					this._IsCrossController = value;
					this.SendPropertyChanged("IsCrossController");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ScpId", DbType="SmallInt")]
		public System.Nullable<short> ScpId
		{
			get
			{
				return this._ScpId;
			}
			set
			{
				if ((this._ScpId != value))
				{
					this.SendPropertyChanging();
					this._ScpId = value;
					this.SendPropertyChanged("ScpId");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsEnabled", DbType="Bit NOT NULL")]
		public bool IsEnabled
		{
			get
			{
				return this._IsEnabled;
			}
			set
			{
				if ((this._IsEnabled != value))
				{
					this.SendPropertyChanging();
					this._IsEnabled = value;
					this.SendPropertyChanged("IsEnabled");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalActionGroup_GlobalProcedureActionGroup", Storage="_GlobalProcedureActionGroups", ThisKey="GlobalActionGroup_ID", OtherKey="GlobalActionGroup_ID")]
		public EntitySet<GlobalProcedureActionGroup> GlobalProcedureActionGroups
		{
			get
			{
				return this._GlobalProcedureActionGroups;
			}
			set
			{
				this._GlobalProcedureActionGroups.Assign(value);
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalActionGroup_GlobalActionGroupAction", Storage="_GlobalActionGroupActions", ThisKey="GlobalActionGroup_ID", OtherKey="GlobalActionGroup_ID")]
		public EntitySet<GlobalActionGroupAction> GlobalActionGroupActions
		{
			get
			{
				return this._GlobalActionGroupActions;
			}
			set
			{
				this._GlobalActionGroupActions.Assign(value);
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalActionGroup_GlobalTrigger", Storage="_GlobalTriggers", ThisKey="GlobalActionGroup_ID", OtherKey="GlobalActionGroup_ID")]
		public EntitySet<GlobalTrigger> GlobalTriggers
		{
			get
			{
				return this._GlobalTriggers;
			}
			set
			{
				this._GlobalTriggers.Assign(value);
			}
		}
		public event System.ComponentModel.PropertyChangingEventHandler PropertyChanging;
		
		public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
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
				this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}
		
		private void attach_GlobalProcedureActionGroups(GlobalProcedureActionGroup entity)
		{
			this.SendPropertyChanging();
			entity.GlobalActionGroup = this;
		}
		
		private void detach_GlobalProcedureActionGroups(GlobalProcedureActionGroup entity)
		{
			this.SendPropertyChanging();
			entity.GlobalActionGroup = null;
		}
		
		private void attach_GlobalActionGroupActions(GlobalActionGroupAction entity)
		{
			this.SendPropertyChanging();
			entity.GlobalActionGroup = this;
		}
		
		private void detach_GlobalActionGroupActions(GlobalActionGroupAction entity)
		{
			this.SendPropertyChanging();
			entity.GlobalActionGroup = null;
		}
		
		private void attach_GlobalTriggers(GlobalTrigger entity)
		{
			this.SendPropertyChanging();
			entity.GlobalActionGroup = this;
		}
		
		private void detach_GlobalTriggers(GlobalTrigger entity)
		{
			this.SendPropertyChanging();
			entity.GlobalActionGroup = null;
		}
	}
}

#pragma warning restore 1591
