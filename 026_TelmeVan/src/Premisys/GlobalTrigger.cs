/*
 * Maps one row of the dbo.GlobalTrigger table to an object for LINQ to SQL, with one property per
 * column and links to a GlobalProcedure, a GlobalActionGroup and a set of GlobalTriggerController
 * children. Every column setter follows the same order: compare with the stored value, call the
 * Changing hook, raise PropertyChanging, write the field, raise PropertyChanged, then call the
 * Changed hook. A data context can use these events to notice edits. The static Read and Enumerate
 * helpers each open their own short-lived PremisysDataContext from the configured connection
 * string and return rows after that context is disposed. The two foreign-key ID properties and
 * their entity properties are kept in step by the association setters and by the attach and detach
 * callbacks of the child set.
 */
using System;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.Windows.Forms;
using TelmeVan.Property;
using TelmeVan.Reports;
using TelmeVan.UI;
using TelmeVan.Chart;
using TelmeVan.Importing;
namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.GlobalTrigger")]
	public partial class GlobalTrigger : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// A single shared instance is passed with every PropertyChanging event. Its property name
		/// is empty, so listeners learn only that this object is about to change, not which
		/// property will change.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		/// <summary>
		/// Backing field for the primary key. Read, the Id override and the
		/// GlobalTriggerControllers association all match on this value.
		/// </summary>
		private short _GlobalTrigger_ID;

		private bool _IsCrossController;

		private System.Nullable<short> _SCP_ID;

		private System.Nullable<short> _SCP_Trigger_Index;

		private System.Nullable<bool> _ExecuteActionGroup;

		private System.Nullable<short> _GlobalProcedure_ID;

		private System.Nullable<short> _GlobalActionGroup_ID;

		private System.Nullable<short> _SourceType_ID;

		private System.Nullable<short> _SourceNamespace_ID;

		private System.Nullable<short> _SourceItem_ID;

		private System.Nullable<long> _CodeMap;

		private System.Nullable<short> _TimeZone_ID;

		private System.Nullable<short> _TransactionType_ID;

		private System.Nullable<short> _TriggerVariableA;

		private System.Nullable<short> _TriggerVariableB;

		private System.Nullable<short> _TriggerVariableC;

		private System.Nullable<short> _TriggerVariableD;

		private System.Nullable<short> _Argument1;

		private System.Nullable<short> _Argument2;

		private System.Nullable<short> _Argument3;

		private System.Nullable<short> _Argument4;

		private System.Nullable<bool> _IsControllerSelectionAutomatic;

		/// <summary>
		/// Child rows whose GlobalTrigger_ID equals this trigger's key. The set is created in the
		/// constructor with attach and detach callbacks, so it is never null on a constructed
		/// instance.
		/// </summary>
		private EntitySet<GlobalTriggerController> _GlobalTriggerControllers;

		/// <summary>
		/// Holds the loaded or assigned GlobalProcedure. Its HasLoadedOrAssignedValue flag controls
		/// whether GlobalProcedure_ID may still be set directly.
		/// </summary>
		private EntityRef<GlobalProcedure> _GlobalProcedure;

		private EntityRef<GlobalActionGroup> _GlobalActionGroup;

		#region Extensibility Method Definitions
		/// <summary>
		/// Hooks another part of this partial class may implement. Under the language rules, a call
		/// to a hook that has no body is dropped together with its argument expressions, so the
		/// setters pay nothing for hooks nobody supplies.
		/// </summary>
		partial void OnCreated();
		partial void OnGlobalTrigger_IDChanging(short value);
		partial void OnGlobalTrigger_IDChanged();
		partial void OnIsCrossControllerChanging(bool value);
		partial void OnIsCrossControllerChanged();
		partial void OnSCP_IDChanging(System.Nullable<short> value);
		partial void OnSCP_IDChanged();
		partial void OnSCP_Trigger_IndexChanging(System.Nullable<short> value);
		partial void OnSCP_Trigger_IndexChanged();
		partial void OnExecuteActionGroupChanging(System.Nullable<bool> value);
		partial void OnExecuteActionGroupChanged();
		partial void OnGlobalProcedure_IDChanging(System.Nullable<short> value);
		partial void OnGlobalProcedure_IDChanged();
		partial void OnGlobalActionGroup_IDChanging(System.Nullable<short> value);
		partial void OnGlobalActionGroup_IDChanged();
		partial void OnSourceType_IDChanging(System.Nullable<short> value);
		partial void OnSourceType_IDChanged();
		partial void OnSourceNamespace_IDChanging(System.Nullable<short> value);
		partial void OnSourceNamespace_IDChanged();
		partial void OnSourceItem_IDChanging(System.Nullable<short> value);
		partial void OnSourceItem_IDChanged();
		partial void OnCodeMapChanging(System.Nullable<long> value);
		partial void OnCodeMapChanged();
		partial void OnTimeZone_IDChanging(System.Nullable<short> value);
		partial void OnTimeZone_IDChanged();
		partial void OnTransactionType_IDChanging(System.Nullable<short> value);
		partial void OnTransactionType_IDChanged();
		partial void OnTriggerVariableAChanging(System.Nullable<short> value);
		partial void OnTriggerVariableAChanged();
		partial void OnTriggerVariableBChanging(System.Nullable<short> value);
		partial void OnTriggerVariableBChanged();
		partial void OnTriggerVariableCChanging(System.Nullable<short> value);
		partial void OnTriggerVariableCChanged();
		partial void OnTriggerVariableDChanging(System.Nullable<short> value);
		partial void OnTriggerVariableDChanged();
		partial void OnArgument1Changing(System.Nullable<short> value);
		partial void OnArgument1Changed();
		partial void OnArgument2Changing(System.Nullable<short> value);
		partial void OnArgument2Changed();
		partial void OnArgument3Changing(System.Nullable<short> value);
		partial void OnArgument3Changed();
		partial void OnArgument4Changing(System.Nullable<short> value);
		partial void OnArgument4Changed();
		partial void OnIsControllerSelectionAutomaticChanging(System.Nullable<bool> value);
		partial void OnIsControllerSelectionAutomaticChanged();
		#endregion
		
		#region AccessUI

		/// <summary>
		/// Fixed value that NamespaceId reports for every GlobalTrigger instance, whatever its row.
		/// </summary>
		const short _namespace = 117;

		/// <summary>
		/// Same value for all instances, taken from the constant above; it does not depend on any
		/// column.
		/// </summary>
		public override short NamespaceId
		{
			get
			{
				return _namespace;
			}
		}
		/// <summary>
		/// Reports the primary key as the generic Id, so code working through the base type sees
		/// GlobalTrigger_ID.
		/// </summary>
		public override short Id
		{
			get { return GlobalTrigger_ID; }
		}

		/// <summary>
		/// Looks up one trigger by primary key with FirstOrDefault, so a missing key returns null
		/// rather than throwing. For example, Read(5) on a table with no row whose key is 5 gives
		/// null. The context is disposed before the method returns, so associations that were not
		/// loaded inside the using block cannot be fetched through it afterwards.
		/// </summary>
		public static GlobalTrigger Read(short triggerId)
		{
			GlobalTrigger globalTrigger = null;

			using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				globalTrigger = (from t in db.GlobalTriggers where t.GlobalTrigger_ID == triggerId select t).FirstOrDefault();
			}

			return globalTrigger;
		}

		/// <summary>
		/// Returns every trigger row in a new list. An empty table gives an empty list, not null.
		/// The returned entities outlive the context that loaded them.
		/// </summary>
		public static List<GlobalTrigger> Enumerate()
		{
			List<GlobalTrigger> globalTriggers = null;

			using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// ToList runs the query here, inside the using block. A deferred query returned
				// past the block would run against a disposed context.
				globalTriggers = (from t in db.GlobalTriggers select t).ToList();
			}

			return globalTriggers;
		}



		#endregion

		/// <summary>
		/// Passes the attach and detach methods to the child set, so adding or removing a
		/// controller through the set also updates that controller's back-reference. OnCreated runs
		/// last, after the association fields are ready.
		/// </summary>
		public GlobalTrigger()
		{
			this._GlobalTriggerControllers = new EntitySet<GlobalTriggerController>(new Action<GlobalTriggerController>(this.attach_GlobalTriggerControllers), new Action<GlobalTriggerController>(this.detach_GlobalTriggerControllers));
			this._GlobalProcedure = default(EntityRef<GlobalProcedure>);
			this._GlobalActionGroup = default(EntityRef<GlobalActionGroup>);
			OnCreated();
		}
		
		/// <summary>
		/// Primary key column, SmallInt NOT NULL. Changing it on a tracked entity changes the
		/// identity the context uses for this row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GlobalTrigger_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short GlobalTrigger_ID
		{
			get
			{
				return this._GlobalTrigger_ID;
			}
			set
			{
				// Assigning the current value again does nothing: no hooks are called and no
				// events are raised.
				if ((this._GlobalTrigger_ID != value))
				{
					// The Changing hook runs before PropertyChanging and before the field is
					// written, so it sees the new value as its argument while the field still
					// holds the old one.
					this.OnGlobalTrigger_IDChanging(value);
					this.SendPropertyChanging();
					this._GlobalTrigger_ID = value;
					this.SendPropertyChanged("GlobalTrigger_ID");
					this.OnGlobalTrigger_IDChanged();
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
					this.OnIsCrossControllerChanging(value);
					this.SendPropertyChanging();
					this._IsCrossController = value;
					this.SendPropertyChanged("IsCrossController");
					this.OnIsCrossControllerChanged();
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
				// Lifted comparison on nullable values: null against null counts as equal, and
				// null against 0 counts as different. Setting SCP_ID from null to 0 therefore
				// raises both events.
				if ((this._SCP_ID != value))
				{
					this.OnSCP_IDChanging(value);
					this.SendPropertyChanging();
					this._SCP_ID = value;
					this.SendPropertyChanged("SCP_ID");
					this.OnSCP_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_Trigger_Index", DbType="SmallInt")]
		public System.Nullable<short> SCP_Trigger_Index
		{
			get
			{
				return this._SCP_Trigger_Index;
			}
			set
			{
				if ((this._SCP_Trigger_Index != value))
				{
					this.OnSCP_Trigger_IndexChanging(value);
					this.SendPropertyChanging();
					this._SCP_Trigger_Index = value;
					this.SendPropertyChanged("SCP_Trigger_Index");
					this.OnSCP_Trigger_IndexChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ExecuteActionGroup", DbType="Bit")]
		public System.Nullable<bool> ExecuteActionGroup
		{
			get
			{
				return this._ExecuteActionGroup;
			}
			set
			{
				if ((this._ExecuteActionGroup != value))
				{
					this.OnExecuteActionGroupChanging(value);
					this.SendPropertyChanging();
					this._ExecuteActionGroup = value;
					this.SendPropertyChanged("ExecuteActionGroup");
					this.OnExecuteActionGroupChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GlobalProcedure_ID", DbType="SmallInt")]
		public System.Nullable<short> GlobalProcedure_ID
		{
			get
			{
				return this._GlobalProcedure_ID;
			}
			set
			{
				if ((this._GlobalProcedure_ID != value))
				{
					// Once a GlobalProcedure entity has been loaded or assigned, writing a
					// different ID here throws ForeignKeyReferenceAlreadyHasValueException before
					// any hook or event runs. The link must then be changed through the
					// GlobalProcedure property, which keeps the entity and the ID consistent.
					if (this._GlobalProcedure.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.OnGlobalProcedure_IDChanging(value);
					this.SendPropertyChanging();
					this._GlobalProcedure_ID = value;
					this.SendPropertyChanged("GlobalProcedure_ID");
					this.OnGlobalProcedure_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GlobalActionGroup_ID", DbType="SmallInt")]
		public System.Nullable<short> GlobalActionGroup_ID
		{
			get
			{
				return this._GlobalActionGroup_ID;
			}
			set
			{
				if ((this._GlobalActionGroup_ID != value))
				{
					// Same rule as for GlobalProcedure_ID. With a loaded or assigned
					// GlobalActionGroup, a differing ID throws, and the association has to be
					// changed through the GlobalActionGroup property.
					if (this._GlobalActionGroup.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.OnGlobalActionGroup_IDChanging(value);
					this.SendPropertyChanging();
					this._GlobalActionGroup_ID = value;
					this.SendPropertyChanged("GlobalActionGroup_ID");
					this.OnGlobalActionGroup_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt")]
		public System.Nullable<short> SourceType_ID
		{
			get
			{
				return this._SourceType_ID;
			}
			set
			{
				if ((this._SourceType_ID != value))
				{
					this.OnSourceType_IDChanging(value);
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
					this.OnSourceType_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceNamespace_ID", DbType="SmallInt")]
		public System.Nullable<short> SourceNamespace_ID
		{
			get
			{
				return this._SourceNamespace_ID;
			}
			set
			{
				if ((this._SourceNamespace_ID != value))
				{
					this.OnSourceNamespace_IDChanging(value);
					this.SendPropertyChanging();
					this._SourceNamespace_ID = value;
					this.SendPropertyChanged("SourceNamespace_ID");
					this.OnSourceNamespace_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceItem_ID", DbType="SmallInt")]
		public System.Nullable<short> SourceItem_ID
		{
			get
			{
				return this._SourceItem_ID;
			}
			set
			{
				if ((this._SourceItem_ID != value))
				{
					this.OnSourceItem_IDChanging(value);
					this.SendPropertyChanging();
					this._SourceItem_ID = value;
					this.SendPropertyChanged("SourceItem_ID");
					this.OnSourceItem_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// Nullable BigInt column, the only 64-bit value in this entity. Its setter follows the
		/// same compare-then-notify order as the others.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CodeMap", DbType="BigInt")]
		public System.Nullable<long> CodeMap
		{
			get
			{
				return this._CodeMap;
			}
			set
			{
				if ((this._CodeMap != value))
				{
					this.OnCodeMapChanging(value);
					this.SendPropertyChanging();
					this._CodeMap = value;
					this.SendPropertyChanged("CodeMap");
					this.OnCodeMapChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimeZone_ID", DbType="SmallInt")]
		public System.Nullable<short> TimeZone_ID
		{
			get
			{
				return this._TimeZone_ID;
			}
			set
			{
				if ((this._TimeZone_ID != value))
				{
					this.OnTimeZone_IDChanging(value);
					this.SendPropertyChanging();
					this._TimeZone_ID = value;
					this.SendPropertyChanged("TimeZone_ID");
					this.OnTimeZone_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt")]
		public System.Nullable<short> TransactionType_ID
		{
			get
			{
				return this._TransactionType_ID;
			}
			set
			{
				if ((this._TransactionType_ID != value))
				{
					this.OnTransactionType_IDChanging(value);
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
					this.OnTransactionType_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TriggerVariableA", DbType="SmallInt")]
		public System.Nullable<short> TriggerVariableA
		{
			get
			{
				return this._TriggerVariableA;
			}
			set
			{
				if ((this._TriggerVariableA != value))
				{
					this.OnTriggerVariableAChanging(value);
					this.SendPropertyChanging();
					this._TriggerVariableA = value;
					this.SendPropertyChanged("TriggerVariableA");
					this.OnTriggerVariableAChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TriggerVariableB", DbType="SmallInt")]
		public System.Nullable<short> TriggerVariableB
		{
			get
			{
				return this._TriggerVariableB;
			}
			set
			{
				if ((this._TriggerVariableB != value))
				{
					this.OnTriggerVariableBChanging(value);
					this.SendPropertyChanging();
					this._TriggerVariableB = value;
					this.SendPropertyChanged("TriggerVariableB");
					this.OnTriggerVariableBChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TriggerVariableC", DbType="SmallInt")]
		public System.Nullable<short> TriggerVariableC
		{
			get
			{
				return this._TriggerVariableC;
			}
			set
			{
				if ((this._TriggerVariableC != value))
				{
					this.OnTriggerVariableCChanging(value);
					this.SendPropertyChanging();
					this._TriggerVariableC = value;
					this.SendPropertyChanged("TriggerVariableC");
					this.OnTriggerVariableCChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TriggerVariableD", DbType="SmallInt")]
		public System.Nullable<short> TriggerVariableD
		{
			get
			{
				return this._TriggerVariableD;
			}
			set
			{
				if ((this._TriggerVariableD != value))
				{
					this.OnTriggerVariableDChanging(value);
					this.SendPropertyChanging();
					this._TriggerVariableD = value;
					this.SendPropertyChanged("TriggerVariableD");
					this.OnTriggerVariableDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument1", DbType="SmallInt")]
		public System.Nullable<short> Argument1
		{
			get
			{
				return this._Argument1;
			}
			set
			{
				if ((this._Argument1 != value))
				{
					this.OnArgument1Changing(value);
					this.SendPropertyChanging();
					this._Argument1 = value;
					this.SendPropertyChanged("Argument1");
					this.OnArgument1Changed();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument2", DbType="SmallInt")]
		public System.Nullable<short> Argument2
		{
			get
			{
				return this._Argument2;
			}
			set
			{
				if ((this._Argument2 != value))
				{
					this.OnArgument2Changing(value);
					this.SendPropertyChanging();
					this._Argument2 = value;
					this.SendPropertyChanged("Argument2");
					this.OnArgument2Changed();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument3", DbType="SmallInt")]
		public System.Nullable<short> Argument3
		{
			get
			{
				return this._Argument3;
			}
			set
			{
				if ((this._Argument3 != value))
				{
					this.OnArgument3Changing(value);
					this.SendPropertyChanging();
					this._Argument3 = value;
					this.SendPropertyChanged("Argument3");
					this.OnArgument3Changed();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Argument4", DbType="SmallInt")]
		public System.Nullable<short> Argument4
		{
			get
			{
				return this._Argument4;
			}
			set
			{
				if ((this._Argument4 != value))
				{
					this.OnArgument4Changing(value);
					this.SendPropertyChanging();
					this._Argument4 = value;
					this.SendPropertyChanged("Argument4");
					this.OnArgument4Changed();
				}
			}
		}
		
		/// <summary>
		/// Nullable Bit column, so it has three states: true, false and null. The inequality guard
		/// treats a change from null to false as a real change.
		/// </summary>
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
					this.OnIsControllerSelectionAutomaticChanging(value);
					this.SendPropertyChanging();
					this._IsControllerSelectionAutomatic = value;
					this.SendPropertyChanged("IsControllerSelectionAutomatic");
					this.OnIsControllerSelectionAutomaticChanged();
				}
			}
		}
		
		/// <summary>
		/// Child controllers joined on GlobalTrigger_ID. The setter does not replace the set
		/// object. Assign changes the contents of the existing set, and items added or removed this
		/// way pass through the attach and detach callbacks.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalTrigger_GlobalTriggerController", Storage="_GlobalTriggerControllers", ThisKey="GlobalTrigger_ID", OtherKey="GlobalTrigger_ID")]
		public EntitySet<GlobalTriggerController> GlobalTriggerControllers
		{
			get
			{
				return this._GlobalTriggerControllers;
			}
			set
			{
				this._GlobalTriggerControllers.Assign(value);
			}
		}
		
		/// <summary>
		/// Foreign-key association on GlobalProcedure_ID. The setter also runs when the new value
		/// equals the current one if nothing has been loaded or assigned yet. For example,
		/// assigning null to an untouched reference still marks it as assigned and sets the ID to
		/// null.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalProcedure_GlobalTrigger", Storage="_GlobalProcedure", ThisKey="GlobalProcedure_ID", OtherKey="GlobalProcedure_ID", IsForeignKey=true)]
		public GlobalProcedure GlobalProcedure
		{
			get
			{
				return this._GlobalProcedure.Entity;
			}
			set
			{
				GlobalProcedure previousValue = this._GlobalProcedure.Entity;
				if (((previousValue != value) 
							|| (this._GlobalProcedure.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					// The reference is cleared before this trigger leaves the old procedure's
					// collection. If that removal calls back into this setter with null, the guard
					// finds no change, and the unlink work is not repeated.
					if ((previousValue != null))
					{
						this._GlobalProcedure.Entity = null;
						previousValue.GlobalTriggers.Remove(this);
					}
					this._GlobalProcedure.Entity = value;
					if ((value != null))
					{
						// Adds this trigger to the new owner's collection so both sides of the
						// link agree.
						value.GlobalTriggers.Add(this);
						// Writes the backing field, not the GlobalProcedure_ID property. This
						// skips that property's throwing guard, its hooks and its own change
						// event. Only the GlobalProcedure change is announced.
						this._GlobalProcedure_ID = value.GlobalProcedure_ID;
					}
					else
					{
						// Clearing the procedure also clears the stored foreign key to null.
						this._GlobalProcedure_ID = default(Nullable<short>);
					}
					this.SendPropertyChanged("GlobalProcedure");
				}
			}
		}
		
		/// <summary>
		/// Same pattern as GlobalProcedure, applied to GlobalActionGroup_ID. The old group loses
		/// this trigger, the new group gains it, and the ID field is copied from the group, or set
		/// to null when no group is given.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalActionGroup_GlobalTrigger", Storage="_GlobalActionGroup", ThisKey="GlobalActionGroup_ID", OtherKey="GlobalActionGroup_ID", IsForeignKey=true)]
		public GlobalActionGroup GlobalActionGroup
		{
			get
			{
				return this._GlobalActionGroup.Entity;
			}
			set
			{
				GlobalActionGroup previousValue = this._GlobalActionGroup.Entity;
				if (((previousValue != value) 
							|| (this._GlobalActionGroup.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						// Clearing the reference first means a callback from the old group's
						// collection sees no change and returns without repeating the work.
						this._GlobalActionGroup.Entity = null;
						previousValue.GlobalTriggers.Remove(this);
					}
					this._GlobalActionGroup.Entity = value;
					if ((value != null))
					{
						value.GlobalTriggers.Add(this);
						// Backing field written directly, so the GlobalActionGroup_ID guard and
						// hooks are not triggered and no change event for the ID is raised.
						this._GlobalActionGroup_ID = value.GlobalActionGroup_ID;
					}
					else
					{
						this._GlobalActionGroup_ID = default(Nullable<short>);
					}
					this.SendPropertyChanged("GlobalActionGroup");
				}
			}
		}
		
		/// <summary>
		/// Raised before a tracked value changes, always with the shared empty-name arguments.
		/// </summary>
		public event PropertyChangingEventHandler PropertyChanging;
		
		/// <summary>
		/// Raised after a change, carrying the name of the property or association that changed.
		/// </summary>
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Does nothing when no handler is subscribed. When handlers exist, it passes the single
		/// shared empty-name arguments object.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// Builds a new PropertyChangedEventArgs for each call, naming the property. It does
		/// nothing when no handler is subscribed.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}

		/// <summary>
		/// Called by the GlobalTriggerControllers set when a controller is added. It raises
		/// PropertyChanging on this trigger, then points the controller's GlobalTrigger back at
		/// this instance.
		/// </summary>
		private void attach_GlobalTriggerControllers(GlobalTriggerController entity)
		{
			this.SendPropertyChanging();
			entity.GlobalTrigger = this;
		}
		
		/// <summary>
		/// Called by the set when a controller is removed. It raises PropertyChanging on this
		/// trigger and clears the controller's GlobalTrigger reference.
		/// </summary>
		private void detach_GlobalTriggerControllers(GlobalTriggerController entity)
		{
			this.SendPropertyChanging();
			entity.GlobalTrigger = null;
		}
	}
}
#pragma warning restore 1591
