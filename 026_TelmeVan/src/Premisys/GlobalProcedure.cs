/*
 * Maps rows of dbo.GlobalProcedure through LINQ to SQL. Static Read and Enumerate lookups and the
 * ActionGroups property each open their own PremisysDataContext on the system connection string
 * and dispose it after materializing the results. Every instance reports the fixed namespace id
 * 119, and its Id comes from the GlobalProcedure_ID key column. Two EntitySet associations link a
 * procedure to its GlobalProcedureActionGroup and GlobalTrigger rows. The constructor wires attach
 * and detach callbacks so that adding or removing a child keeps that child's GlobalProcedure
 * back-reference in step.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Data.Linq;
using System.Linq;
using System.Linq.Expressions;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Premisys
{
    [global::System.Data.Linq.Mapping.TableAttribute(Name = "dbo.GlobalProcedure")]
    public class GlobalProcedure
        : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
    {
        #region fields

        /// <summary>
        /// One shared instance with an empty name is passed on every changing notification, so
        /// handlers aren't told which property is about to change.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        /// <summary>
        /// GlobalGroup reads its namespace from a column, but every procedure shares this one
        /// constant.
        /// </summary>
        private const short _namespaceId = 119;
        
        private short _GlobalProcedure_ID;
        
        private bool _IsCrossController;
        
        /// <summary>
        /// The column and the field after it are nullable smallints, so a procedure row may have no
        /// SCP_ID or SCP_Procedure_Index.
        /// </summary>
        private System.Nullable<short> _SCP_ID;
        
        private System.Nullable<short> _SCP_Procedure_Index;
        
        /// <summary>
        /// Both sets are created in the constructor, so they are never null on instances built
        /// through it.
        /// </summary>
        private EntitySet<GlobalProcedureActionGroup> _GlobalProcedureActionGroups;
        
        private EntitySet<GlobalTrigger> _GlobalTriggers;

        #endregion

        public override short NamespaceId
        {
            get { return _namespaceId; }
        }

        public override short Id
        {
            get { return GlobalProcedure_ID; }
        }

        #region Query Methods

        public static GlobalProcedure Read(short globalProcedureId)
        {
            GlobalProcedure procedure = null;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // GlobalProcedure_ID is the only key column, so at most one row matches.
                // FirstOrDefault returns null when the id doesn't exist.
                procedure = (from gp in db.GlobalProcedures
                             where gp.GlobalProcedure_ID == globalProcedureId
                             select gp).FirstOrDefault();
            }

            return procedure;
        }

        public static List<GlobalProcedure> Enumerate()
        {
            List<GlobalProcedure> procedures = null;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList runs the query before the context is disposed. An empty table gives an
                // empty list, not null.
                procedures = (from gp in db.GlobalProcedures select gp).ToList(); 
            }

            return procedures;
        }

        public List<GlobalActionGroup> ActionGroups
        {
            get
            {
                List<GlobalActionGroup> groups = null;

                using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // This joins the link table to GlobalActionGroups on GlobalActionGroup_ID and
                    // keeps only links whose GlobalProcedure_ID equals this instance's. Each
                    // access runs the query again in a new context instead of reading the
                    // GlobalProcedureActionGroups association.
                    groups = (from procedureActionGroups in db.GlobalProcedureActionGroups
                              join actionGroups in db.GlobalActionGroups
                              on procedureActionGroups.GlobalActionGroup_ID equals actionGroups.GlobalActionGroup_ID
                              where procedureActionGroups.GlobalProcedure_ID == GlobalProcedure_ID
                              select actionGroups).ToList();
                }

                return groups;
            }
        }

        #endregion
        public GlobalProcedure()
        {
                        // The attach callback runs whenever an entity is added to a set, and the
                        // detach callback runs whenever one is removed. Each callback sets or
                        // clears that entity's GlobalProcedure back-reference.
                        this._GlobalProcedureActionGroups = new EntitySet<GlobalProcedureActionGroup>(new Action<GlobalProcedureActionGroup>(this.attach_GlobalProcedureActionGroups), new Action<GlobalProcedureActionGroup>(this.detach_GlobalProcedureActionGroups));
                        this._GlobalTriggers = new EntitySet<GlobalTrigger>(new Action<GlobalTrigger>(this.attach_GlobalTriggers), new Action<GlobalTrigger>(this.detach_GlobalTriggers));
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GlobalProcedure_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short GlobalProcedure_ID
        {
            get
            {
                return this._GlobalProcedure_ID;
            }
            set
            {
                // Notifications fire only on a real change: Changing before the field is stored,
                // then Changed with the property name.
                if ((this._GlobalProcedure_ID != value))
                {
                    this.SendPropertyChanging();
                    this._GlobalProcedure_ID = value;
                    this.SendPropertyChanged("GlobalProcedure_ID");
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                // Null compared with null counts as equal and raises nothing. Null compared with a
                // value, or two different values, raises both notifications.
                if ((this._SCP_ID != value))
                {
                    this.SendPropertyChanging();
                    this._SCP_ID = value;
                    this.SendPropertyChanged("SCP_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_Procedure_Index", DbType="SmallInt")]
        public System.Nullable<short> SCP_Procedure_Index
        {
            get
            {
                return this._SCP_Procedure_Index;
            }
            set
            {
                if ((this._SCP_Procedure_Index != value))
                {
                    this.SendPropertyChanging();
                    this._SCP_Procedure_Index = value;
                    this.SendPropertyChanged("SCP_Procedure_Index");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalProcedure_GlobalProcedureActionGroup", Storage="_GlobalProcedureActionGroups", ThisKey="GlobalProcedure_ID", OtherKey="GlobalProcedure_ID")]
        public EntitySet<GlobalProcedureActionGroup> GlobalProcedureActionGroups
        {
            get
            {
                return this._GlobalProcedureActionGroups;
            }
            set
            {
                // Assign replaces the set's contents with the items of value and keeps the set
                // object itself. The attach and detach callbacks wired in the constructor
                // therefore still run for the added and removed items.
                this._GlobalProcedureActionGroups.Assign(value);
            }
        }
        
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name="GlobalProcedure_GlobalTrigger", Storage="_GlobalTriggers", ThisKey="GlobalProcedure_ID", OtherKey="GlobalProcedure_ID")]
        public EntitySet<GlobalTrigger> GlobalTriggers
        {
            get
            {
                return this._GlobalTriggers;
            }
            set
            {
                // This follows the same pattern as GlobalProcedureActionGroups: contents are
                // replaced and the trigger callbacks fire for each entity added or removed.
                this._GlobalTriggers.Assign(value);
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
        
        private void attach_GlobalProcedureActionGroups(GlobalProcedureActionGroup entity)
        {
            // This raises the procedure's own changing notification before the child is pointed at
            // it, because the child collection is about to change.
            this.SendPropertyChanging();
            entity.GlobalProcedure = this;
        }
        
        private void detach_GlobalProcedureActionGroups(GlobalProcedureActionGroup entity)
        {
            this.SendPropertyChanging();
            // Clearing the back-reference mirrors the entity's removal from the set.
            entity.GlobalProcedure = null;
        }
        
        private void attach_GlobalTriggers(GlobalTrigger entity)
        {
            this.SendPropertyChanging();
            entity.GlobalProcedure = this;
        }
        
        private void detach_GlobalTriggers(GlobalTrigger entity)
        {
            this.SendPropertyChanging();
            // Detaching a trigger clears its link to this procedure in the same way, after the
            // changing notification.
            entity.GlobalProcedure = null;
        }
    }
}
