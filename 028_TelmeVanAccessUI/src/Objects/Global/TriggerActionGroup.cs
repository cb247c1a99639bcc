namespace TelmeVan.AccessUI.Objects.Global
{
    #region Using Directives

    using System;
    using AppContext = TelmeVan.AppContext;
    using System.ComponentModel;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;

    using TelmeVan.Access.Common;
    using TelmeVan.Access.Common.DownloadStatus;
    using TelmeVan.AccessUI.Collections.Global;
    using TelmeVan.AccessUI.Security;
    using TelmeVan.Common;
    using TelmeVan.Common.Security;
    using TelmeVan.Premisys;

    #endregion //Using Directives

    /// <summary>
    /// This is the Global Trigger TriggerActionGroup class.
    /// </summary>
    public class TriggerActionGroup : AccessBO
    {
        #region Member Variables

        private Int16 _controllerId;
        private Int16 _actionGroupId;
        private Boolean _isEnabled;
        private Boolean _isCrossController;
        private SortedDictionary<Int16, TriggerAction> _sortedActions;

        #endregion //Member Variables

        #region Accessor Methods

        /// <summary>
        /// Contructor based on a LinkNode. This is what is used  
        /// by LinkNode.GetBusinessObj method.
        /// NOTE: The caller should have taken care of the DB 
        ///       connection.        
        /// </summary>
        public TriggerActionGroup( LinkNode linkNode )
            : base( linkNode )
        {
            // The id must be set before Read, because Read selects by _actionGroupId.
            this._actionGroupId = linkNode.Id;
            this.Read();
        }

        /// <summary>
        /// This constructor is provided as a way to instantiate a BO-derived 
        /// object, populate it with all info from the DB, and save it.  Upon  
        /// successful completion of the read method, the database Id, description, 
        /// status, and LinkNode also are populated.
        /// </summary>
        /// <param name="databaseId">The action group ID number.</param>
        public TriggerActionGroup( Int16 databaseId )
            : base( databaseId, null )
        {
            this._actionGroupId = databaseId;

            // If no row exists, Read leaves the fields at their defaults: _sortedActions stays
            // null and base.Read is skipped.
            this.Read();
        }

        /// <summary>
        /// Contructor for TriggerActionGroup
        /// </summary>
        public TriggerActionGroup( Int16 id, TriggerActionGroupCollection parent )
            : base( id, parent )
        {
            // These defaults are used for a new group until ReadCreateIfAbsent loads or creates
            // the row. Create writes IsCrossController as true, which differs from the false
            // default here.
            this._actionGroupId = id;
            this._isEnabled = true;
            this._isCrossController = false;
            this._sortedActions = new SortedDictionary<Int16, TriggerAction>();
            // Calls the base helper rather than this.Read directly, so the base class decides
            // whether to read an existing row or create a new one.
            base.ReadCreateIfAbsent();
        }

        /// <summary>
        /// The Wpf property is set to false if the AccessBO is appropriate to display
        /// in the UI as a WinForm in the mdi window. It is used by a parent node
        /// to decide whether to display a winform or a wpf control in its childspanel.
        /// </summary>
        public override bool IsWinform
        {
            get { return false; }
        }

        /// <summary>Gets the unique TriggerActionGroup id</summary>
        public Int16 ActionGroupId
        {
            get { return this._actionGroupId; }
        }

        /// <summary>Gets or Sets the TriggerActionGroup Controller Id</summary>
        public Int16 ControllerId
        {
            get { return this._controllerId; }
            set { this._controllerId = value; }
        }

        /// <summary>
        /// Gets the parent TriggerActionGroupParent object.
        /// </summary>
        public new TriggerActionGroupCollection Parent
        {
            get { return (TriggerActionGroupCollection)base.Parent; }
        }

        /// <summary>Gets or Sets the sorted action map</summary>
        public SortedDictionary<Int16, TriggerAction> SortedActions
        {
            get { return this._sortedActions; }
        }

        /// <summary>Gets or sets the Is Triger Enabled</summary>
        public Boolean IsEnabled
        {
            get { return this._isEnabled; }
            set { this._isEnabled = value; }
        }

        /// <summary>Get or sets the Is Cross Controller boolean</summary>
        public Boolean IsCrossController
        {
            get { return this._isCrossController; }
            set { this._isCrossController = value; }
        }

        /// <summary>
        /// Gets a bit mask of "OR-ed" values that represents which core actions 
        /// are valid menu items for the ctx menu.
        /// </summary>
        public override Int32 ControlMenuMask
        {
            // 'OR-ed' bit mask, which represents which actions are valid context menu items.
            get { return 1; }
        }

        /// <summary>
        /// Attempts to update the CrossController boolean from the database
        /// </summary>
        public void UpdateCrossController()
        {
            using ( PremisysDataContext DataContext = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
            {
                var takeValueTemp =
                    from globalActionGroup in DataContext.GlobalActionGroups
                    where globalActionGroup.GlobalActionGroup_ID == this._actionGroupId
                    select new
                    {
                        IsCrossController = globalActionGroup.IsCrossController,
                        ControllerId = globalActionGroup.ScpId
                    };
                // Throws NullReferenceException on the next line if no row has this id.
                var takeValue = takeValueTemp.FirstOrDefault();

                this._isCrossController = takeValue.IsCrossController;
                // As in Read, a null ScpId is mapped to -1 here.
                this._controllerId = takeValue.ControllerId.GetValueOrDefault( -1 );
            }
        }

        #endregion //Accessor Methods

        #region Virtual Method Implementations

        /// <summary>
        /// This method calls the layer Create method, populates
        /// all the db values, and creates a LinkNode.
        /// Assume DB connection is present.
        /// </summary>
        [Localizable( false )]
        public override void Create()
        {
            try
            {
                String name;

                using ( PremisysDataContext DataContext = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
                {
                    GlobalActionGroup globalActionGroup = new GlobalActionGroup();
                    globalActionGroup.GlobalActionGroup_ID = this._actionGroupId;
                    // New rows start as cross-controller and enabled, with no ScpId. Read maps
                    // that missing ScpId to controller -1.
                    globalActionGroup.IsCrossController = true;
                    globalActionGroup.IsEnabled = true;
                    DataContext.GlobalActionGroups.InsertOnSubmit( globalActionGroup );
                    // The row is committed before the base record and link node are created. If a
                    // later step throws, this row stays in the database.
                    DataContext.SubmitChanges();
                }

                name = this.Parent.ChildName;
                // Example: a ChildName of "Group" and id 5 give "Group(ID: 5)".
                this.Name = name + "(ID: " + this._actionGroupId + ")";

                this.Description = Constant.Description + name;
                base.Create();

                base.AssociateLinkNode( this.Parent.Link, TreeType.GLOBAL_TREE, false );
            }
            catch ( Exception e )
            {
                this.HandleCreateException( e );
            }
        }

        /// <summary>
        /// Read any layer2 or control information from db.
        /// Assume that db connection is made.
        /// </summary>
        public override void Read()
        {
            // Tracks whether the row was found. base.Read runs only after a successful load, and
            // outside the using block.
            Boolean read = false;

            try
            {
                using ( PremisysDataContext DataContext = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
                {
                    GlobalActionGroup globalActionGroup =
                        ( from actionGroups in DataContext.GlobalActionGroups
                          where actionGroups.GlobalActionGroup_ID == this._actionGroupId
                          select actionGroups ).SingleOrDefault( );

                    // TEST: Verify that the record exists.
                    if ( globalActionGroup != null )
                    {
                        read = true;

                        this._actionGroupId = globalActionGroup.GlobalActionGroup_ID;
                        this._isCrossController = globalActionGroup.IsCrossController;
                        this._isEnabled = globalActionGroup.IsEnabled;
                        // -1 stands for "no controller" throughout this class.
                        this._controllerId = globalActionGroup.ScpId.GetValueOrDefault( -1 );

                        IQueryable<GlobalActionGroupAction> globalActionGroupActions =
                            from actionGroupActions in DataContext.GlobalActionGroupActions
                            where actionGroupActions.GlobalActionGroup_ID == this._actionGroupId
                            select actionGroupActions;

                        // Rebuilt on every read, so actions removed in the database do not linger.
                        // Add throws on a duplicate SequenceNumber, and that error goes to
                        // HandleReadException.
                        this._sortedActions = new SortedDictionary<Int16, TriggerAction>( );
                        foreach ( GlobalActionGroupAction actionGroupAction in globalActionGroupActions )
                        {
                            this._sortedActions.Add( actionGroupAction.SequenceNumber, new TriggerAction( actionGroupAction.GlobalAction_ID ) );
                        }
                    }
                }

                if ( read )
                    base.Read();
            }
            catch ( Exception e )
            {
                this.HandleReadException( e );
            }
        }

        /// <summary>
        /// Assume that the db connection is made.
        /// </summary>
        public override void Update()
        {
            try
            {
                using ( PremisysDataContext DataContext = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
                {
                    GlobalActionGroup globalActionGroup =
                        ( from actionGroups in DataContext.GlobalActionGroups
                          where actionGroups.GlobalActionGroup_ID == this._actionGroupId
                          select actionGroups ).SingleOrDefault( );

                    if ( globalActionGroup != null )
                    {
                        List<GlobalActionGroupAction> oldGlobalActionGroupActions =
                            ( from globalActionGroupActions in DataContext.GlobalActionGroupActions
                              where globalActionGroupActions.GlobalActionGroup_ID == this._actionGroupId
                              select globalActionGroupActions ).ToList( );

                        DownloadChangeResult downloadChangeResult = new DownloadChangeResult( );

                        // Determine list of containing procedures based on contents of old (and current) ActionGroup, may not want to include new procedures
                        Boolean changed = globalActionGroup.IsCrossController != this._isCrossController;
                        if ( changed )
                        {
                            // Make a guess that procedures should update.
                            downloadChangeResult.ChangeType = DownloadChangeType.HardwareOnlyUpdate;

                            // Check whether the stored group was local before the change.
                            Boolean nowGlobal = globalActionGroup.IsCrossController;
                            // A ScpId of -1 or null means no controller is assigned, so there is
                            // nothing to list.
                            if ( !nowGlobal &&
                                 globalActionGroup.ScpId.HasValue &&
                                 globalActionGroup.ScpId.Value != -1 )
                            {
                                // We don't know what to update, so add the old listed controller
                                // to the list of known controllers needing an update.
                                downloadChangeResult.ControllersAffected.Add( (Int16)globalActionGroup.ScpId.Value );
                            }
                            else if ( nowGlobal &&
                                      this._controllerId != -1 )
                            {
                                // We don't know what to update, so add the old listed controller
                                // to the list of known controllers needing an update.
                                downloadChangeResult.ControllersAffected.Add( this._controllerId );
                            }
                        }
                        else if ( !globalActionGroup.IsCrossController )
                        {
                            // Only reached when the cross-controller flag is unchanged and the
                            // stored group is local. A cross-controller group that stays
                            // cross-controller adds no controllers here.
                            Boolean possibleNonGlobalChange = false;
                            possibleNonGlobalChange |= globalActionGroup.IsEnabled != this._isEnabled;
                            // A controller change covers both null to a real id and one id to
                            // another. Going from null to -1 does not count, because -1 means no
                            // controller.
                            possibleNonGlobalChange |= !globalActionGroup.ScpId.HasValue && this._controllerId != -1 ||
                                                       globalActionGroup.ScpId.HasValue && globalActionGroup.ScpId.Value != this._controllerId;

                            Boolean actionGroupChanged = false;
                            // Differing counts already mean the actions changed. With equal
                            // counts, every stored sequence number must map to the same action id.
                            // Example: stored {1:A, 2:B} against {1:A, 3:B} is a change because
                            // key 2 is missing.
                            if ( oldGlobalActionGroupActions.Count == this._sortedActions.Count )
                            {
                                foreach ( GlobalActionGroupAction action in oldGlobalActionGroupActions )
                                {
                                    // Determine if there's a difference in the DB versus self
                                    if ( this._sortedActions.ContainsKey( action.SequenceNumber ) )
                                    {
                                        TriggerAction triggerAction = this._sortedActions[action.SequenceNumber];
                                        // Overwritten on each pass, so the break below must stay.
                                        // Without it, a later match would reset an earlier
                                        // mismatch to false.
                                        actionGroupChanged = triggerAction.ActionId != action.GlobalAction_ID;
                                    }
                                    else
                                        actionGroupChanged = true;

                                    // If there is, assume it could cause an update.
                                    if ( actionGroupChanged )
                                        break;
                                }
                            }
                            else
                                actionGroupChanged = true;

                            // Check if the action group needs an update, but the
                            // procedures don't have to.
                            if ( possibleNonGlobalChange || actionGroupChanged )
                            {
                                downloadChangeResult.ChangeType = DownloadChangeType.HardwareOnlyUpdate;

                                // If we didn't change the controller under us, and
                                // the controller is not -1, then we know it's at least
                                // affected by the change, if there are involved procedures.
                                if ( this._controllerId != -1 &&
                                     globalActionGroup.ScpId.HasValue &&
                                     globalActionGroup.ScpId.Value != -1 )
                                {
                                    // The controller moved from one real id to another, so both
                                    // the old and the new controller need a download.
                                    if ( this._controllerId != globalActionGroup.ScpId.Value )
                                    {
                                        downloadChangeResult.ControllersAffected.Add( this._controllerId );
                                        downloadChangeResult.ControllersAffected.Add( globalActionGroup.ScpId.Value );
                                    }
                                    else if ( this._controllerId != -1 )
                                    {
                                        // We don't know what to update, so add the old listed controller
                                        // to the list of known controllers needing an update.
                                        downloadChangeResult.ControllersAffected.Add( this._controllerId );
                                    }
                                }
                                else if ( this._controllerId != -1 )
                                {
                                    // We don't know what to update, so add the old listed controller
                                    // to the list of known controllers needing an update.
                                    downloadChangeResult.ControllersAffected.Add( this._controllerId );
                                }
                            }
                        }

                        // Finally merge any change that was updated by multiple events.
                        this._changeResult.MergeChangeResult( downloadChangeResult );

                        // Update data from db
                        globalActionGroup.IsCrossController = this._isCrossController;
                        globalActionGroup.IsEnabled = this._isEnabled;
                        globalActionGroup.ScpId = this._controllerId;
                        // The group row is saved before its actions are replaced. Each
                        // SubmitChanges is a separate commit. If a later step fails, the row and
                        // the action mapping can disagree.
                        DataContext.SubmitChanges();

                        // Delete previous mapping
                        DataContext.GlobalActionGroupActions.DeleteAllOnSubmit( oldGlobalActionGroupActions );
                        // The old rows are deleted and committed before the new ones are inserted.
                        // Inserting first would collide with rows that have the same group id and
                        // sequence number.
                        DataContext.SubmitChanges();

                        // Create new mapping
                        List<GlobalActionGroupAction> newGlobalActionGroupActions = new List<GlobalActionGroupAction>( );
                        // SortedDictionary enumerates in ascending sequence number, so rows are
                        // written in action order.
                        foreach ( KeyValuePair<Int16, TriggerAction> triggerAction in this._sortedActions )
                        {
                            GlobalActionGroupAction newGlobalActionGroupAction = new GlobalActionGroupAction( );
                            newGlobalActionGroupAction.GlobalActionGroup_ID = this._actionGroupId;
                            newGlobalActionGroupAction.GlobalAction_ID = triggerAction.Value.ActionId;
                            newGlobalActionGroupAction.SequenceNumber = triggerAction.Key;

                            newGlobalActionGroupActions.Add( newGlobalActionGroupAction );
                        }

                        // Update DB
                        DataContext.GlobalActionGroupActions.InsertAllOnSubmit( newGlobalActionGroupActions );
                        DataContext.SubmitChanges();

                        // Locate Global Procedures based on ActionGroup
                        List<GlobalProcedure> remoteHostWarrantedGlobalProcedures = new List<GlobalProcedure>( );
                        // The procedure links are collected after the actions change, so the
                        // procedures that use this group re-evaluate whether a remote host is
                        // needed.
                        foreach ( GlobalProcedureActionGroup gpag in globalActionGroup.GlobalProcedureActionGroups )
                        {
                            if ( gpag != null )
                            {
                                remoteHostWarrantedGlobalProcedures.Add( gpag.GlobalProcedure );
                            }
                        }
                        // Uses the same context as the submits above, so any further changes it
                        // makes go through this context.
                        GlobalTriggerHelper.UpdateRemoteHostRequired( DataContext, remoteHostWarrantedGlobalProcedures );
                    }
                }

                // Runs even when no row was found. In that case nothing is written to the
                // database, but base.Update is still called.
                base.Update();
            }
            catch ( Exception e )
            {
                HandleUpdateException( e );
            }
        }

        /// <summary>
        /// Assume that the database connection has been opened.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using ( PremisysDataContext dataContext = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
                {
                    // Declare our result of the removal.
                    this._changeResult = new DownloadChangeResult( );

                    // If the controller is not -1, we should indicate a hardware
                    // update by listing that controller.
                    if ( !this._isCrossController &&
                         this._controllerId != -1 )
                    {
                        this._changeResult.ChangeType = DownloadChangeType.HardwareOnlyUpdate;
                        this._changeResult.ControllersAffected.Add( this._controllerId );
                    }

                    GlobalActionGroup globalActionGroup =
                        ( from actionGroups in dataContext.GlobalActionGroups
                          where actionGroups.GlobalActionGroup_ID == this._actionGroupId
                          select actionGroups ).SingleOrDefault( );

                    if ( globalActionGroup != null )
                    {
                        // The linked procedures must be captured before the mapping rows are
                        // deleted. After SubmitChanges the links no longer exist to find them.
                        List<GlobalProcedure> procedures = new List<GlobalProcedure>( );
                        foreach ( GlobalProcedureActionGroup gpag in globalActionGroup.GlobalProcedureActionGroups )
                        {
                            if ( gpag != null )
                            {
                                procedures.Add( gpag.GlobalProcedure );
                            }
                        }

                        // Prepare command to take out from DB.
                        dataContext.GlobalActionGroups.DeleteAllOnSubmit(
                            from actionGroups in dataContext.GlobalActionGroups
                            where actionGroups.GlobalActionGroup_ID == this._actionGroupId
                            select actionGroups );

                        // Prepare command to delete any mapping to procedures.
                        dataContext.GlobalProcedureActionGroups.DeleteAllOnSubmit(
                            from procedureActionGroups in dataContext.GlobalProcedureActionGroups
                            where procedureActionGroups.GlobalActionGroup_ID == this._actionGroupId
                            select procedureActionGroups );

                        // Prepare command to delete the action mapping.
                        dataContext.GlobalActionGroupActions.DeleteAllOnSubmit(
                            from actionGroupActions in dataContext.GlobalActionGroupActions
                            where actionGroupActions.GlobalActionGroup_ID == this._actionGroupId
                            select actionGroupActions );

                        // Commit changes.
                        dataContext.SubmitChanges();

                        // Reprocess trigger elements based on ActionGroup deletion
                        GlobalTriggerHelper.UpdateRemoteHostRequired( dataContext, procedures );
                    }
                }

                // Runs even when the row was already gone, so the base cleanup still happens.
                base.Delete();
            }
            catch ( Exception e )
            {
                this.HandleDeleteException( e );
            }
        }

        /// <summary>
        /// Gets the properties dialog.
        /// NOTE: A subclass overrides this method, and it should be accessible through
        /// features provided by AccessBO.
        /// </summary>
        /// <returns>The Winform Properties Dialog for this object, if any.</returns>
        [Localizable( false )]
        public override PropertiesBase GetPropertiesDialog()
        {
            throw new NotImplementedException( "Global Trigger Objects Use A WPF Properties Dialog And Not A WinForm Properties Dialog." );
        }

        /// <summary>
        /// Test actions dialog for demo purposes.
        /// </summary>
        /// <param name="methods">Methods to pass to dialog to aid in the
        /// communication within the UI</param>
        /// <returns></returns>
        [Localizable( false )]
        public override ActionsBase GetActionsDialog( IMainFormAccessMethods methods )
        {
            throw new NotImplementedException( "Not valid. Demo purpose only." );
        }

        #endregion //Virtual Method Implementations

        /// <summary>
        /// This function uses the AccessPermissionType parameter to determine whether
        /// this object has permission to be executed (Read, Change, etc...). The
        /// function checks the GlobalActionGroup type provided by the object result and
        /// its properties; this is since SGlobalActionGroup has sub types.
        /// </summary>
        public override Boolean UserHasComponentPermission( AccessPermissionType permissionType )
        {
            Boolean value = true;

            // The permission is checked against the node id, not the action group id.
            value &= SecurityPermissionHelper.UserHasComponentPermissionForGlobalTriggerActionGroup( _nodeId, permissionType, false, -1 );

            return value;
        }

        /// <summary>
        /// This method is used strictly for PluginHost support to enable the removal of components without 
        /// the BO object needing to be active (which would cause a read and unduly alter its current contents)
        /// </summary>
        /// <param name="linkNode"></param>
        /// <returns></returns>
        internal static DownloadChangeResult Delete( LinkNode linkNode )
        {
            // Works from the stored row only. It never touches an in-memory object, which would
            // trigger a Read and change its contents.
            DownloadChangeResult downloadChangeResult = new DownloadChangeResult( );
            using ( PremisysDataContext dataContext = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
            {
                GlobalActionGroup globalActionGroup =
                    ( from actionGroups in dataContext.GlobalActionGroups
                      where actionGroups.GlobalActionGroup_ID == linkNode.Id
                      select actionGroups ).SingleOrDefault( );

                if ( globalActionGroup != null )
                {
                    // Only a local group tied to a real controller needs a hardware download. For
                    // cross-controller groups, or when no row exists, the result stays at its
                    // defaults.
                    if ( !globalActionGroup.IsCrossController &&
                         globalActionGroup.ScpId.HasValue &&
                         globalActionGroup.ScpId.Value != -1 )
                    {
                        downloadChangeResult.ChangeType = DownloadChangeType.HardwareOnlyUpdate;
                        downloadChangeResult.ControllersAffected.Add( globalActionGroup.ScpId.Value );
                    }

                    List<GlobalProcedure> procedures = new List<GlobalProcedure>( );
                    foreach ( GlobalProcedureActionGroup gpag in globalActionGroup.GlobalProcedureActionGroups )
                    {
                        if ( gpag != null )
                        {
                            procedures.Add( gpag.GlobalProcedure );
                        }
                    }

                    // Prepare command to take out from DB.
                    dataContext.GlobalActionGroups.DeleteAllOnSubmit(
                        from actionGroups in dataContext.GlobalActionGroups
                        where actionGroups.GlobalActionGroup_ID == linkNode.Id
                        select actionGroups );

                    // Prepare command to delete any mapping to procedures.
                    dataContext.GlobalProcedureActionGroups.DeleteAllOnSubmit(
                        from procedureActionGroups in dataContext.GlobalProcedureActionGroups
                        where procedureActionGroups.GlobalActionGroup_ID == linkNode.Id
                        select procedureActionGroups );

                    // Prepare command to delete the action mapping.
                    dataContext.GlobalActionGroupActions.DeleteAllOnSubmit(
                        from actionGroupActions in dataContext.GlobalActionGroupActions
                        where actionGroupActions.GlobalActionGroup_ID == linkNode.Id
                        select actionGroupActions );

                    // Commit changes.
                    dataContext.SubmitChanges( );
                    // The tree node and its security are removed only after the database delete
                    // commits, and only when the row existed.
                    dataContext.ID_NodeDelete( linkNode.UiId, linkNode.Id, AppContext.One.Settings.Username );

                    linkNode.DeleteSecurity( );

                    // Reprocess trigger elements based on ActionGroup deletion
                    GlobalTriggerHelper.UpdateRemoteHostRequired( dataContext, procedures );
                }
            }

            return downloadChangeResult;
        }
    }
}
