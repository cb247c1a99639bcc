using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Security;
using TelmeVan.AccessUI.Wpf.DeleteTimeZone;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Logging;
using TelmeVan.Extensions;
using ContextMenu = System.Windows.Forms.ContextMenu;

namespace TelmeVan.AccessUI
{
    /// <summary>TimeZone is a collection of six Time Intervals</summary>
    public class TimeZone : AccessBO
    {
        /// <summary>
        /// Mode 2 applies until Read loads a stored mode or a constructor passes one in.
        /// </summary>
        private int _mode = 2;
        private TimeIntervalCollection _timeIntervalCollection;
        /// <summary>
        /// -1 marks a time zone that has no id yet. Every constructor replaces it.
        /// </summary>
        private int _timeZoneId = -1;
        /// <summary>
        /// Create sets this to false so that the next properties dialog opens in create mode.
        /// GetPropertiesDialog sets it back to true right after using it.
        /// </summary>
        private bool isEditMode = true;

        #region overloaded constructors
        /// <summary>
        /// TimeZone (when using a link node as arg)
        /// </summary>
        /// <param name="linkNode">BLL object overhead for building navigation tree on client side app.</param>
        public TimeZone(LinkNode linkNode) : base(linkNode)
        {
            _timeZoneId = linkNode.Id;
            Read();
        }

        /// <summary>
        /// TimeZone (when using one int and Parent as args)
        /// </summary>
        /// <param name="DB_ID">int. Id of the Timezone</param>
        /// <param name="Parent">Parent node of the Timezone</param>
        public TimeZone(int DB_ID, object Parent) : base(DB_ID, Parent)
        {
            _timeZoneId = DB_ID;
            Read();
            ChildrenInit();
            // A default Modified_TimeStamp means base.Read found no record, so the time zone and
            // its intervals are created now.
            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
            {
                Create();
            }
        }
        
        /// <summary>
        /// timezone constructor when mode and override are defined
        /// </summary>
        /// <param name="DB_ID"></param>
        /// <param name="mode"></param>
        /// <param name="isOverride"></param>
        /// <param name="Parent"></param>
        /// <param name="isSystemGenerated"></param>
        public TimeZone(int DB_ID, int mode, bool isOverride, object Parent, bool isSystemGenerated) : base(DB_ID, Parent)
        {
            // Mode, override and IsSystemGenerated must be set before Read and Create. Read
            // overwrites the mode if a row exists, and Create uses all three for the name and the
            // stored row.
            _mode = mode;
            IsOverride = isOverride;
            _timeZoneId = DB_ID;
            IsSystemGenerated = isSystemGenerated;
            Read();
            ChildrenInit();
            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
            {
                Create();
            }
        }

        /// <summary>
        /// TimeZone (when using two ints and a Parent as args)
        /// </summary>
        /// <param name="TimeZone_ID">Id of the Timezone</param>
        /// <param name="Mode">Interger value specifying mode</param>
        /// <param name="Parent">Parent node of the Timezone</param>
        public TimeZone(int TimeZone_ID, int Mode, bool isOverride, object Parent) : base(TimeZone_ID, Parent)
        {
            _timeZoneId = TimeZone_ID;
            _mode = Mode;
            IsOverride = isOverride;
            // Only the base record is read, so the mode passed in is kept even when a stored row
            // exists.
            base.Read();
            ChildrenInit();
        }
        #endregion overloaded constructors

        #region properties
        public int TimeZone_ID
        {
            get { return _timeZoneId; }
        }

        public int Mode
        {
            get { return _mode; }
            set { _mode = value; }
        }

        /// <summary>
        /// DB Flag to indicate whether a Timezone is overridden
        /// </summary>
        public bool IsOverride
        {
            get;
            set;
        }
        
        /// <summary>
        /// Indicates which actions are available to this object in popup menu from controls on forms
        /// </summary>
        public override int ControlMenuMask
        {
            get { return 1; }
        }

        public TimeIntervalCollection TimeIntervalCollection
        {
            get { return LinkNodeManager.GetCollectionFromChildren<TimeIntervalCollection>(_linkNode); }
        }
        #endregion properties

        #region public or protected virtual methods
        /// <summary>
        /// ChildrenInit.  Initializes all child access business objects
        /// </summary>
        private static void ChildrenInit()
        {
        }

        /// <summary>
        /// Create calls the database to add the new Timezone record.
        /// It sets the name of the timezone (ID attached for user identification)
        /// It then calls the base class to actually do the saving
        /// The base class creates records in the AccessBOLog and CardholderLog database tables
        /// </summary>
        [System.ComponentModel.Localizable(false)] //NOTE: Server-level exception
        public override void Create()
        {
            try
            {
                // The properties dialog requested after a create then opens with edit mode off,
                // once.
                isEditMode = false;

                using (var sqlcon = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var sqlcmd = new SqlCommand("ID_TimeZoneCreate", sqlcon)
                    {
                        CommandType = CommandType.StoredProcedure
                    };
                    var param = new SqlParameter("@TimeZone_ID", SqlDbType.SmallInt);
                    param.SetInt(_timeZoneId);
                    sqlcmd.Parameters.Add(param);
                    param = new SqlParameter("@TimeZoneMode_ID", SqlDbType.SmallInt);
                    param.SetInt(_mode);
                    sqlcmd.Parameters.Add(param);
                    param = new SqlParameter("@TimeZoneOverride", SqlDbType.Bit);
                    param.SetBool(IsOverride);
                    sqlcmd.Parameters.Add(param);
                    sqlcon.Open();
                    sqlcmd.ExecuteNonQuery();
                }

                // System-generated zones get a fixed name with no ID. Mode 1 gives
                // "*Always*Active*", and any other mode, including the default 2, gives
                // "*Never*Active*".
                var nameConstant = IsSystemGenerated ? "*Always*Active*" : ((AccessBOCollection)Parent).ChildName;
                if (IsSystemGenerated)
                {
                    nameConstant = _mode == 1 ? nameConstant : "*Never*Active*";
                    Name = nameConstant;
                }
                else
                {
                    // For example, a ChildName of "Time Zone" and id 7 gives "Time Zone(ID: 7)".
                    // The description uses the name without the ID suffix.
                    Name = nameConstant + @"(ID: " + _timeZoneId + ")";
                }

                // The time zone row must exist before the base record and link are created, and
                // the link must exist before the intervals that hang under it.
                Description = Constant.Description + nameConstant;

                // Create the base object after we create this object
                base.Create();

                // After the base record is created add the link
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Schedule, true);

                _timeIntervalCollection = new TimeIntervalCollection(_timeZoneId, this);

                TimeInterval ti = null;
                // The loop stops when the collection holds six intervals, so it adds fewer if some
                // are already there. Interval ids are 6 × zone id + i, so zone 3 gets 18 through
                // 23. Convert.ToInt16 throws an OverflowException for an id above 32767.
                for (int i = 0; _timeIntervalCollection.Count < 6; i++)
                {
                    int timeInterval_ID = i + 6 * Convert.ToInt16(_timeZoneId);
                    ti = new TimeInterval(timeInterval_ID, _timeIntervalCollection);
                    _timeIntervalCollection.Add(ti);
                }
                // Only the first of the six intervals is enabled on creation.
                ti = _timeIntervalCollection[0];
                ti.Enable = true;

                // ServerLog
                AppContext.One.Logger.ServerLog(string.Format("The {0} TimeZone is created. NodeID: {1}", Name, Node_ID), Category.EventGeneration);
            } 
            #region catch
            catch (CreateDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                // Other exceptions are wrapped as CreateDataException. If the handler swallows
                // them, the constructor that called Create still completes.
                ex.WriteToTrace();
                CreateDataException newEx = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch
        }

        /// <summary>
        /// Read pulls pertinent information from Timezone table on the server
        /// The base class reads data from AccessBO table in the database
        /// </summary>
        public override void Read()
        {
            try
            {
                using (var sqlcon = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var sqlcmd = new SqlCommand("ID_TimeZoneRead", sqlcon)
                    {
                        CommandType = CommandType.StoredProcedure
                    };
                    var param_tz_id = new SqlParameter("@TimeZone_ID", SqlDbType.SmallInt);
                    param_tz_id.SetInt(_timeZoneId);
                    sqlcmd.Parameters.Add(param_tz_id);
                    sqlcon.Open();
                    using (SqlDataReader reader = sqlcmd.ExecuteReader())
                    {
                        // The mode and the override flag come from the time zone row. With no
                        // row, base.Read is skipped, which leaves
                        // Modified_TimeStamp at its default and triggers Create in the
                        // constructors.
                        if (reader.Read())
                        {
                            _mode = reader["TimeZoneMode_ID"].GetInt();
                            // ID_TimeZoneRead returns no override column, so the flag is read from the row.
                            using (var db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                                IsOverride = db.TimeZones.Where(tz => tz.TimeZone_ID == _timeZoneId).Select(tz => tz.IsOverride).FirstOrDefault();

                            //Call the base class to get data from AccessBO table
                            base.Read();
                        }
                    }
                }
            } 
            #region catch
            catch (ReadDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                ReadDataException newEx = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch
        }

        /// <summary>
        /// Update saves Timezone information to the database timezone table
        /// Timezone does not hold id since it is an identity seed in the database
        /// After it completes, it calls the base to do the AccessBO tables
        /// The base class creates records in the AccessBOLog and CardholderLog database tables
        /// </summary>
        [System.ComponentModel.Localizable(false)] //NOTE: Server-level exception
        public override void Update()
        {
            try
            {
                using (var sqlcon = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var sqlcmd = new SqlCommand("ID_TimeZoneUpdate", sqlcon)
                    {
                        CommandType = CommandType.StoredProcedure
                    };
                    // The ID and override flags are sent again together with the mode, so all
                    // three must be current before Update runs.
                    var param = new SqlParameter("@TimeZone_ID", SqlDbType.SmallInt);
                    param.SetInt(_timeZoneId);
                    sqlcmd.Parameters.Add(param);
                    param = new SqlParameter("@TimeZoneMode_ID", SqlDbType.SmallInt);
                    param.SetInt(_mode);
                    sqlcmd.Parameters.Add(param);
                    param = new SqlParameter("@TimeZoneOverride", SqlDbType.Bit);
                    param.SetBool(IsOverride);
                    sqlcmd.Parameters.Add(param);
                    sqlcon.Open();
                    sqlcmd.ExecuteNonQuery();
                }

                //Call base class to update AccessBO table
                base.Update();

                // iDSR:190131 issue under regular Premisys work flow expecting time interval collection created at startup - is not. it is now per our requirements
                if ((_timeIntervalCollection == null) && (_linkNode != null))
                {
                    // A time zone loaded from the tree has no collection field yet, so the field
                    // is filled from the matching child link node before the intervals are saved.
                    LinkNode matchingNode = LinkNodeManager.GetLinkNodeCollectionFromChildren<TimeIntervalCollection>(_linkNode);
                    if (matchingNode != null)
                        _timeIntervalCollection = (TimeIntervalCollection)matchingNode.AccessCollectionLink;
                }

                if (_timeIntervalCollection != null)
                {
                    foreach (TimeInterval ti in _timeIntervalCollection)
                    {
                        // Each interval is saved only after the time zone and base records, so a
                        // failure here leaves the zone updated but some intervals unsaved.
                        ti.Update();
                    }
                }

                // ServerLog
                AppContext.One.Logger.ServerLog(string.Format("The {0} TimeZone is updated. NodeID: {1}", Name, Node_ID), Category.EventGeneration);
            }
            #region catch
            catch (UpdateDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                UpdateDataException newEx = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch
        }

        /// <summary>
        /// Delete the Timezone object record.  First it deletes the record from the database Timezone table
        /// After it completes, it calls the base to do the AccessBO tables
        /// The base class creates records in the AccessBOLog and CardholderLog database tables
        /// </summary>
        [System.ComponentModel.Localizable(false)] //NOTE: Server-level exception
        public override void Delete()
        {
            try
            {
                using (var sqlcon = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var sqlcmd = new SqlCommand("ID_TimeZoneDelete", sqlcon)
                    {
                        CommandType = CommandType.StoredProcedure
                    };
                    var param_tz_id = new SqlParameter("@TimeZone_ID", SqlDbType.SmallInt);
                    // The time zone row goes first, then the base record, then the interval
                    // collection found under the link node.
                    param_tz_id.SetInt(_timeZoneId);
                    sqlcmd.Parameters.Add(param_tz_id);
                    sqlcon.Open();
                    sqlcmd.ExecuteNonQuery();
                }

                // Delete the base object after we delete this object
                base.Delete();

                if (_linkNode != null)
                {
                    var timeIntervals = LinkNodeManager.GetCollectionFromChildren<TimeIntervalCollection>(_linkNode);
                    if (timeIntervals != null)
                        timeIntervals.Delete();
                }

                // ServerLog
                AppContext.One.Logger.ServerLog(string.Format("The {0} TimeZone is deleted. NodeID: {1}", Name, Node_ID), Category.EventGeneration);
            }
            #region catch
            catch (DeleteDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                DeleteDataException newEx = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch
        }
        
        /// <summary>
        /// Common dialog method called when controls need a properties dialog and Access Objects are not neccessarily in the same dll as the Controls
        /// </summary>
        /// <param name="masterList">ImageList.  Needed to show the images on the control tree</param>
        /// <returns>DialogResult</returns>
        public override DialogResult PropertiesDialog(ImageList masterList, bool newAddition)
        {
            DialogResult result = DialogResult.Cancel;
            PropertiesBase dlg = null;

            try
            {
                dlg = GetPropertiesDialog();
                dlg.MasterImageList = masterList;
                result = dlg.ShowDialog();
                // OK saves the zone together with its intervals through Update.
                if (result == DialogResult.OK)
                {
                    Update();
                }
                else if (result == DialogResult.Cancel)
                {
                    // iDSR:190131 issue under regular Premisys work flow expecting time interval collection created at startup - is not. it is now per our requirements
                    if ((_timeIntervalCollection == null) && (_linkNode != null))
                    {
                        LinkNode matchingNode = LinkNodeManager.GetLinkNodeCollectionFromChildren<TimeIntervalCollection>(_linkNode);
                        if (matchingNode != null)
                            _timeIntervalCollection = (TimeIntervalCollection)matchingNode.AccessCollectionLink;
                    }

                    if (_timeIntervalCollection != null)
                    {
                        // On Cancel, the in-memory intervals and their link nodes are thrown away
                        // and reread, so edits made in the dialog are discarded. Detaching each
                        // node's parent and object keeps the old nodes from pointing back into the
                        // tree.
                        _timeIntervalCollection.Clear();

                        _timeIntervalCollection.Link.Children.ForEach(
                            linkNode =>
                            {
                                linkNode.Parent = null;
                                linkNode.AccessObjectLink = null;
                            });
                        _timeIntervalCollection.Link.Children.Clear();
                        _timeIntervalCollection.Read();
                    }

                    if (dlg.DataExceptionOccurred)
                    {
                        // A zone added just before the dialog failed is removed from its parent
                        // and deleted, so no half-created entry remains.
                        if (newAddition) //Delete the timezone by un-doing the tasks done so far
                        {
                            if (_parent != null)
                            {
                                AccessBOCollection parent = (AccessBOCollection)_parent;
                                parent.RemoveChild(this);
                            }
                            Delete();
                        }
                        // This exception is not an IDDataException at this point of origin only if
                        // the dialog stored another type. Anything else is wrapped as
                        // AccessUIException below.
                        throw dlg.DataException;
                    }
                }
            }
            #region catch
            catch (IDDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException newEx = new AccessUIException("Error occurred on Properties dialog for " + GetType(), ex);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch

            if (dlg != null)
            {
                dlg.Dispose();
                dlg = null;
            }

            return result;
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            TimeZoneProperties timeZoneSetting = new TimeZoneProperties(this, isEditMode);
            // Every later dialog opens in edit mode, until Create clears the flag again.
            isEditMode = true;
            return timeZoneSetting;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new TimeZoneActions(this, methods);
        }

        /// <summary>
        /// Delete dialog that is called from the context menu when the user presses delete on the control node
        /// </summary>
        /// <returns>DeleteDialogResult</returns>
        public override DeleteDialogResult DeleteDialog()
        {
            DeleteDialogResult result = new DeleteDialogResult();

            try
            {
                var accessBOList = new System.Collections.Generic.List<AccessBO> { this };

                using (DeleteTimeZoneDialog deleteTimeZoneDialog = new DeleteTimeZoneDialog(accessBOList))
                {
                    // The WPF confirmation is shown only when related items exist. Only an
                    // explicit true result deletes the zone and marks DownloadRequired.
                    if (deleteTimeZoneDialog.RelatedItemsCount > 0)
                    {
                        deleteTimeZoneDialog.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                        deleteTimeZoneDialog.BringIntoView();
                        var deleted = deleteTimeZoneDialog.ShowDialog();
                        if (deleted.HasValue && deleted.Value)
                        {
                            Delete();
                            result.Result = DialogResult.OK;
                            DownloadRequired = true;
                        }
                    }
                    else
                    {
                        // With nothing related, the base dialog handles both the confirmation and
                        // the delete.
                        result = base.DeleteDialog();
                    }
                }
            }
                #region catch
            catch (IDDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                var exception = new DeleteDataException(@"Failed to delete the database records.", ex);
                if (AppContext.One.ExHandler.Handle(exception)) throw exception;
            }
                #endregion catch
            return result;
        }

        /// <summary>
        /// Determines if the current user has permission to perform tasks on active
        /// controller objects (e.g. ability to enroll, download to hardware, edit, etc.)
        /// </summary>
        /// <param name="permissionType">The task the user is attempting to perform</param>
        /// <returns>True if user has the permission</returns>
        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            var result = true;

            // The result starts true and is ANDed, so the time zone check alone decides the
            // outcome.
            result &= SecurityPermissionHelper.UserHasComponentPermissionForTimeZone(_nodeId, permissionType);

            return result;
        }

        #endregion public or protected virtual methods

        #region public static properties
        public static Int16? SystemGeneratedAlwaysActive
        {
            get
            {
                // Mode 1 is always active and mode 0 is never active. Both match the naming in
                // Create.
                var always = GetSystemGeneratedTimeZone(1);
                return always;
            }
        }

        public static Int16? SystemGeneratedNeverActive
        {
            get
            {
                var neverActive = GetSystemGeneratedTimeZone(0);
                return neverActive;
            }
        }

        private static Int16? GetSystemGeneratedTimeZone(int mode)
        {
            // A stored system zone id is returned as is. Only a null id leads to a new zone being
            // created.
            Int16? timeZone = mode == 0 ? TelmeVan.Premisys.TimeZone.SystemNeverActiveTimeZoneID : TelmeVan.Premisys.TimeZone.SystemAlwaysActiveTimeZoneID;

            if (timeZone != null)
            {
                return timeZone;
            }

            // The next free smallint id is reserved before the tree is searched. If no collection
            // is found, null is returned and nothing is created.
            timeZone = (Int16)(AccessCommonLookup.FindNextSmallintDatabaseID("TimeZone", "TimeZone_ID"));
            var tree = LinkNode.CreateTree(TreeType.Schedule);
            var timeZoneCollection =
                tree[0].Children.FirstOrDefault(child => child.UiId == "TelmeVan.AccessUI.TimeZoneCollection");
            if (timeZoneCollection == null)
                return null;

            var tzs = new TimeZoneCollection(timeZoneCollection, 1);
            // isSystemGenerated true gives the fixed name. The constructor creates the records
            // only if none exist for that id yet.
            var aa = new TimeZone((int)timeZone, mode, false, tzs, true);
            return (Int16)aa.TimeZone_ID;
        }

        #endregion
    }
}
